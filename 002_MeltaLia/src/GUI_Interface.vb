''' <summary>
''' What the GUI holds the Controller by.
''' </summary>
Public Interface GUI_Interface
End Interface
