Imports System.IO

''' <summary>
''' Software database tables and an update server folder, as the update server holds them.
''' </summary>
Module UpdateServerData

    Friend Function NeuerOrdner() As String
        Dim pfad As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(pfad)
        Return pfad
    End Function

    ''' <summary>
    ''' Writes the three tables as the typed tables write them: MX31 (ID 1, HT 2) with two versions,
    ''' and ZIRC (ID 2, HT 9) with zircVersionen rows of increasing date.
    ''' </summary>
    Friend Sub SchreibeTabellen(ByVal ordner As String, ParamArray zircVersionen As String())
        Dim produkte As New ZIMOSWDBDataSet.ProduktTypDataTable
        produkte.Rows.Add(1, 2, 0, 0, "MX31")
        produkte.Rows.Add(2, 9, 0, 0, "ZIRC")
        produkte.WriteXml(Path.Combine(ordner, "ProduktTyp.xml"))
        Dim texte As New ZIMOSWDBDataSet.BeschreibungDataTable
        texte.Rows.Add(1, "Neue Menüs", "New menus", "V1", "V1")
        texte.WriteXml(Path.Combine(ordner, "Beschreibung.xml"))
        Dim sw As New ZIMOSWDBDataSet.SWVersionDataTable
        sw.Rows.Add(1, 1, 5, 30, 0, "5.30", True, "mx31_0530.zip", 1, New Date(2020, 1, 1), "a")
        sw.Rows.Add(2, 1, 5, 31, 2, "5.31.2", True, "mx31_0531.zip", 1, New Date(2021, 1, 1), "b")
        For i As Integer = 0 To zircVersionen.Length - 1
            Dim v As String() = zircVersionen(i).Split("."c)
            sw.Rows.Add(10 + i, 2, CInt(v(0)), CInt(v(1)), CInt(v(2)), zircVersionen(i), True, "zirc_setup_" & i & ".exe", 1, New Date(2022, 1, 1).AddDays(i), "z")
        Next
        sw.WriteXml(Path.Combine(ordner, "SWVersion.xml"))
    End Sub

    ''' <summary>
    ''' Serves /update/ with the three tables and the files they link, one of them outside the folder.
    ''' </summary>
    Friend Function UpdateServerOrdner() As String
        Dim wurzel As String = NeuerOrdner()
        Dim update As String = Path.Combine(wurzel, "update")
        Directory.CreateDirectory(update)
        SchreibeTabellen(update, "1.3.0")
        Dim sw As New ZIMOSWDBDataSet.SWVersionDataTable
        sw.ReadXml(Path.Combine(update, "SWVersion.xml"))
        sw.Rows.Add(20, 1, 5, 40, 0, "5.40", True, "../ausserhalb.bin", 1, New Date(2019, 1, 1), "x")
        sw.WriteXml(Path.Combine(update, "SWVersion.xml"))
        For Each datei As String In {"mx31_0530.zip", "mx31_0531.zip", "zirc_setup_0.exe"}
            File.WriteAllText(Path.Combine(update, datei), "Inhalt " & datei)
        Next
        File.WriteAllText(Path.Combine(wurzel, "ausserhalb.bin"), "nie")
        Return wurzel
    End Function

    Friend Sub WarteAufAbgleich()
        Dim ende As Date = Date.Now.AddSeconds(30)
        Do While DBManager.getDBState = DBManager.DBAnzeigeState.IsRunning AndAlso Date.Now < ende
            Threading.Thread.Sleep(100)
        Loop
    End Sub

End Module
