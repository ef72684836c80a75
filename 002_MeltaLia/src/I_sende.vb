''' <summary>
''' The port a device sends on.
''' </summary>
Public Interface I_sende
    Property PortName() As String
    ReadOnly Property isOpen As Boolean
End Interface
