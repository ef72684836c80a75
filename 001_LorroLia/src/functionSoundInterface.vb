''' <summary>
''' Describes a function's sound entry: number, empty flag and three byte settings.
''' </summary>
Public Interface FunctionSoundInterface

    Property isEmpty() As Boolean
    Property FunctionNum As Integer

    Property soundCV1() As Byte
    Property soundCV2() As Byte
    Property soundCV3() As Byte

End Interface
