Imports System.Diagnostics
Imports System.IO

''' <summary>
''' The serial line with a device stand-in behind it (the base station, or the decoder programmer with
''' its decoder): socat links a pty as /dev/ttyUSB0 and runs the stand-in on its other end. The test
''' process runs with the line shim in LD_PRELOAD and in the mount namespace that hides /dev/ttyS0
''' (run-tests.sh).
''' </summary>
Public Class StandInLine
    Implements IDisposable

    Public Const Port As String = "/dev/ttyUSB0"
    Public ReadOnly Ordner As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly socat As Process

    Public Sub New(ByVal argumente As String, Optional ByVal programm As String = "BaseStation.exe")
        Directory.CreateDirectory(Ordner)
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, programm)
        socat = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=" & Port & " ""EXEC:mono " & exe & " " & argumente & " --out " & Ordner & """") With {.UseShellExecute = False})
        Warte(10, Function() File.Exists(Port))
        ' Mono may take seconds to start the stand-in on a busy machine.
        Warte(30, Function() File.Exists(Path.Combine(Ordner, "bereit")))
        Threading.Thread.Sleep(500)
    End Sub

    ''' <summary>What the stand-in kept under that name, empty if nothing yet.</summary>
    Public Function Empfangen(ByVal name As String) As Byte()
        Dim pfad As String = Path.Combine(Ordner, name)
        If Not File.Exists(pfad) Then Return New Byte() {}
        Using fs As New FileStream(pfad, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim daten(CInt(fs.Length) - 1) As Byte
            fs.Read(daten, 0, daten.Length)
            Return daten
        End Using
    End Function

    Public Shared Function Warte(ByVal sekunden As Integer, ByVal fertig As Func(Of Boolean)) As Boolean
        Dim ende As Date = Date.Now.AddSeconds(sekunden)
        Do Until fertig() OrElse Date.Now > ende
            Threading.Thread.Sleep(50)
        Loop
        Return fertig()
    End Function

    ''' <summary>Waits until bedingung has held for a second on end, or the time is up.</summary>
    Public Shared Function WarteRuhig(ByVal sekunden As Integer, ByVal bedingung As Func(Of Boolean)) As Boolean
        Dim seit As Date = Date.Now
        Return Warte(sekunden, Function()
                                   If Not bedingung() Then seit = Date.Now
                                   Return Date.Now - seit > TimeSpan.FromSeconds(1)
                               End Function)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", "-TERM " & socat.Id).WaitForExit()
        socat.WaitForExit(5000)
        Warte(5, Function() Not File.Exists(Port))
    End Sub

End Class
