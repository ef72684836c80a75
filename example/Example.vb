' Plays the GUI's part: connects to a base station on the port given on the command line, searches
' the handhelds behind it, prints the base and each handheld found, and closes the port.
'   mono Example.exe /dev/ttyUSB0
Imports MeltaLia

Module Example

    Private Function Warte(ByVal sekunden As Integer, ByVal fertig As Func(Of Boolean)) As Boolean
        Dim ende As Date = Date.Now.AddSeconds(sekunden)
        Do Until fertig() OrElse Date.Now > ende
            Threading.Thread.Sleep(100)
        Loop
        Return fertig()
    End Function

    Sub Main(ByVal args As String())
        Log_c.setDelegate = New Log_c.DelegateStruct With {
            .logdelegate = Sub(s) Console.Error.WriteLine(s),
            .Protokolldelegate = Sub(s) Console.Error.WriteLine(s)}
        Dim c As New Controller
        c.connectTOBasis(args(0), IO.Ports.Handshake.None)
        Warte(60, Function() c.CurrentAction = Controller.State_e.BasisgerätGefunden OrElse c.CurrentAction = Controller.State_e.KeineVerbindung)
        If c.CurrentAction <> Controller.State_e.BasisgerätGefunden Then
            Console.WriteLine("Kein Basisgerät an " & args(0))
            Environment.Exit(1)
        End If
        Dim basis As Basis_alt_c = c.getBasis
        Console.WriteLine("Basis: " & basis.myAnzeigeTyp & " SW " & basis.getSWHauptNr & "." & basis.getSWNebenNr & " CAN " & basis.getCanNum)

        c.sucheFahrpult(True, True, True, True)
        ' The four searches run one after another; the last one leaves the state at rest.
        Dim ruhig As Date = Date.Now
        Warte(30, Function()
                         If c.CurrentAction <> Controller.State_e.FahrpulteSucheAbgeschlossen Then ruhig = Date.Now
                         Return Date.Now - ruhig > TimeSpan.FromSeconds(1)
                     End Function)
        For Each gerät As MX31x_MXFU_MX21_c In c.getDevice
            If gerät IsNot Nothing Then
                Console.WriteLine("Fahrpult: " & gerät.getTypInText & " CAN " & gerät.getCanNum & " SW " & gerät.getSWHauptNr & "." & gerät.getSWNebenNr)
            End If
        Next
        basis.ClosePort()
    End Sub

End Module
