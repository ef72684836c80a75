Imports System.Diagnostics

''' <summary>
''' A local HTTP or FTP server for one test, started with Debian's python3 on 127.0.0.1.
''' </summary>
Public Class LocalServer
    Implements IDisposable

    Private ReadOnly prozess As Process

    Private Sub New(ByVal argumente As String)
        prozess = Process.Start(New ProcessStartInfo("/usr/bin/python3", argumente) With {.UseShellExecute = False, .RedirectStandardError = True})
        Threading.Thread.Sleep(1500)
    End Sub

    ''' <summary>Serves the folder on port 80.</summary>
    Public Shared Function Http(ByVal ordner As String) As LocalServer
        Return New LocalServer("-m http.server 80 --bind 127.0.0.1 --directory """ & ordner & """")
    End Function

    ''' <summary>Takes uploads into the folder on port 21, for the user and password the code sends.</summary>
    Public Shared Function Ftp(ByVal ordner As String) As LocalServer
        Return New LocalServer("-m pyftpdlib -i 127.0.0.1 -p 21 -w -d """ & ordner & """ -u ""<FTP_USER>"" -P ""<FTP_PASSWORD>""")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        prozess.Kill()
        prozess.WaitForExit()
    End Sub

End Class
