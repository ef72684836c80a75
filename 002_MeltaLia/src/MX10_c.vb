''' <summary>
''' Adds no members of its own; everything comes from Basis_alt_c.
''' </summary>
Public Class MX10_c
    Inherits MeltaLia.Basis_alt_c
End Class
