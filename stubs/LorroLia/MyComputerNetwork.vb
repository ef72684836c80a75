' Stand-in for one member of the Visual Basic runtime, compiled into LorroLia: under Mono,
' My.Computer.Network.UploadFile with showUI True throws NullReferenceException inside the
' runtime's own progress dialog, and DownloadFile does not create the destination's folder as the
' .NET Framework does (it throws DirectoryNotFoundException). This My.Computer.Network uploads as
' the runtime does, without the dialog, and creates the folder before handing a download on to the
' runtime; every other member is the runtime's own.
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

        Public Shadows Sub DownloadFile(ByVal address As String, ByVal destinationFileName As String, ByVal userName As String, ByVal password As String, ByVal showUI As Boolean, ByVal connectionTimeout As Integer, ByVal overwrite As Boolean)
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(destinationFileName)))
            MyBase.DownloadFile(address, destinationFileName, userName, password, showUI, connectionTimeout, overwrite)
        End Sub

    End Class

End Namespace
