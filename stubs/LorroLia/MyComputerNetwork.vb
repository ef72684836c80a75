' Stand-in for one member of the Visual Basic runtime, compiled into LorroLia: under Mono,
' My.Computer.Network.UploadFile with showUI True throws NullReferenceException inside the
' runtime's own progress dialog. This My.Computer.Network uploads as the runtime does, without the
' dialog; every other member is the runtime's own.
Namespace My

    Partial Friend Class MyComputer

        Private ReadOnly _network As New NetworkOhneDialog

        Public Shadows ReadOnly Property Network As NetworkOhneDialog
            Get
                Return _network
            End Get
        End Property

    End Class

    Friend Class NetworkOhneDialog
        Inherits Microsoft.VisualBasic.Devices.Network

        Public Shadows Sub UploadFile(ByVal sourceFileName As String, ByVal address As String, ByVal userName As String, ByVal password As String, ByVal showUI As Boolean, ByVal connectionTimeout As Integer)
            MyBase.UploadFile(sourceFileName, address, userName, password, False, connectionTimeout)
        End Sub

    End Class

End Namespace
