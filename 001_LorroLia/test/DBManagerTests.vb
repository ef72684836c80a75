Imports System.IO
Imports Xunit

''' <summary>
''' Tests of the software database manager; each reaches it through DBManager.GetInstance, and the
''' assembly attribute makes them run one at a time.
''' </summary>
Public Class DBManagerTests

    <Fact>
    Public Sub XmlTablesAnswerQueriesAndAreWrittenBack()
        Dim ordner As String = NeuerOrdner()
        ' The ZIRC rows get increasing dates in argument order, so 1.1.0 has the latest date even
        ' though 1.2.0 is the highest version.
        SchreibeTabellen(ordner, "1.0.0", "1.2.0", "1.1.0")
        Dim db As DBManager = DBManager.GetInstance
        db.readDataFromXML(ordner)

        ' MX31 has 5.30.0 and 5.31.2, and the second has the later date, so the newest has Nnr 31.
        Assert.Equal(31, db.getNewestSW("MX31").Nnr)
        Assert.Equal("mx31_0530.zip", db.getSWDatafromName("MX31", 5, 30, 0).FileLink)
        Assert.Equal(2, db.getAllSWData(1).Count)
        Dim zirc As List(Of ZIMOSWDBDataSet.SWVersionRow) = db.getAllSWData("ZIRC")
        ' Only one ZIRC row comes back, and it is 1.1.0, the row with the latest date.
        Assert.Equal("1.1.0", Assert.Single(zirc).Vtxt)
        Assert.Equal("ZIRC", Assert.Single(db.getProduktIDs(9)).ProduktName)
        Assert.Equal("Neue Menüs", db.getBeschreibung(1))
        Assert.Equal("New menus", db.getBeschreibung(1, True))

        Dim export As String = NeuerOrdner()
        db.writeDataToXML(export)
        Dim gelesen As New ZIMOSWDBDataSet.SWVersionDataTable
        gelesen.ReadXml(Path.Combine(export, "SWVersion.xml"))
        ' Five rows were read, but the written SWVersion.xml holds three.
        Assert.Equal(3, gelesen.Count)
        Assert.True(File.Exists(Path.Combine(export, "ProduktTyp.xml")))
        Assert.True(File.Exists(Path.Combine(export, "Beschreibung.xml")))
    End Sub

    <Fact>
    Public Sub SyncFetchesTablesAndLinkedFilesFromTheUpdateServer()
        Global.LorroLia.My.MySettings.Default("UpdateServer") = "127.0.0.1"
        Dim ziel As String = Path.Combine(NeuerOrdner(), "sync")
        Directory.CreateDirectory(ziel)
        Using LocalServer.Http(UpdateServerOrdner())
            ' DBAbgleich returns while the sync is still running, so the state is IsRunning right
            ' after the call and WarteAufAbgleich polls for up to 30 seconds.
            DBManager.GetInstance.DBAbgleich(ziel)
            Assert.Equal(DBManager.DBAnzeigeState.IsRunning, DBManager.getDBState)
            WarteAufAbgleich()
        End Using
        Assert.Equal(DBManager.DBAnzeigeState.Finish, DBManager.getDBState)
        Assert.Equal("Inhalt mx31_0531.zip", File.ReadAllText(Path.Combine(ziel, "mx31_0531.zip")))
        Assert.True(File.Exists(Path.Combine(ziel, "zirc_setup_0.exe")))
        ' The server table links "../ausserhalb.bin", and the sync must not write that file beside
        ' the target folder.
        Assert.False(File.Exists(Path.Combine(ziel, "..", "ausserhalb.bin")))
        Assert.Equal(5, DBManager.GetInstance.getNewestSW("MX31").Hnr)

        ' A linked file the server lacks, then tables it lacks (the last sync's stay): each sync fails.
        Dim ohneDatei As String = UpdateServerOrdner()
        File.Delete(Path.Combine(ohneDatei, "update", "zirc_setup_0.exe"))
        ' Each pair is a server root and a target folder: first a fresh target, with one linked
        ' file missing on the server, then an empty server root synced into the earlier target.
        For Each server As String() In {({ohneDatei, Path.Combine(NeuerOrdner(), "sync")}), ({NeuerOrdner(), ziel})}
            Using LocalServer.Http(server(0))
                DBManager.GetInstance.DBAbgleich(server(1))
                WarteAufAbgleich()
            End Using
            Assert.Equal(DBManager.DBAnzeigeState.Fail, DBManager.getDBState)
        Next
    End Sub

    <Fact>
    Public Sub SavedTablesAreUploadedByFtp()
        Global.LorroLia.My.MySettings.Default("UpdateServer") = "127.0.0.1"
        Dim quelle As String = NeuerOrdner()
        SchreibeTabellen(quelle, "1.0.0")
        Global.LorroLia.My.MySettings.Default("ZIMOP_pfad") = NeuerOrdner()
        Dim ftpWurzel As String = NeuerOrdner()
        ' The uploaded tables are compared under update in the FTP root, so that folder is created
        ' here.
        Directory.CreateDirectory(Path.Combine(ftpWurzel, "update"))
        Dim db As DBManager = DBManager.GetInstance
        For Each datei As String In {"SWVersion.xml", "Beschreibung.xml", "ProduktTyp.xml"}
            db.saveFF(Path.Combine(quelle, datei))
        Next
        Using LocalServer.Ftp(ftpWurzel)
            db.uploadXML()
        End Using
        For Each datei As String In {"SWVersion.xml", "Beschreibung.xml", "ProduktTyp.xml"}
            Assert.Equal(File.ReadAllBytes(Path.Combine(quelle, datei)), File.ReadAllBytes(Path.Combine(ftpWurzel, "update", datei)))
        Next
    End Sub

    <Fact>
    Public Sub AccessAdministrationRunsOnTheSqliteStandIn()
        Dim ordner As String = NeuerOrdner()
        Dim datei As String = Path.Combine(ordner, "ZIMOSWDB.mdb")
        ' Two ProduktTyp rows in the column order of the typed table: ID, HT, two zero columns,
        ' then the name.
        File.WriteAllText(Path.Combine(ordner, "produkte.csv"), "1,2,0,0,MX31" & vbLf & "2,9,0,0,ZIRC" & vbLf)
        Using sqlite As Process = Process.Start(New ProcessStartInfo("/usr/bin/sqlite3", """" & datei & """") With {.UseShellExecute = False, .RedirectStandardInput = True, .WorkingDirectory = ordner})
            sqlite.StandardInput.WriteLine(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ZIMOSWDB.sql")))
            sqlite.StandardInput.WriteLine(".import --csv produkte.csv ProduktTyp")
            ' Closing standard input ends the script, and WaitForExit stops the database file from
            ' being opened before sqlite3 is done with it.
            sqlite.StandardInput.Close()
            sqlite.WaitForExit()
        End Using
        Dim db As DBManager = DBManager.GetInstance
        db.connectString = datei

        ' Apostrophes in both texts check that the inserted values are quoted.
        Dim id As Integer = db.insertBeschreibung("Lok's Menü", "Loco's menu", "V5", "V5")
        Assert.Equal("Lok's Menü", db.getBeschreibung(id))
        db.insertSW("VALUES (1, 5, 30, 0, '5.30', True, 'mx31_0530.zip', " & id & ", '2021-01-01', 'a')")
        ' This overload takes each field on its own; the date arrives already in quotes, and the
        ' version text and internal version contain apostrophes.
        db.insertSW("1", "5", "31", "2", "5.31.2 'beta'", True, "mx31_0531.zip", id.ToString, "'2020-01-01'", "b's")
        ' 5.30 is dated 2021 and 5.31.2 is dated 2020, so the newest by date is Nnr 30, not the
        ' higher version.
        Assert.Equal(30, db.getNewestSW("MX31").Nnr)
        Assert.Equal({"MX31", "ZIRC"}, db.getAllProduktNames())

        Global.LorroLia.My.MySettings.Default("ZIMOP_pfad") = NeuerOrdner()
        ' The tables are written to ZIMOP_pfad as XML and read back, and the quoted texts must
        ' come through unchanged.
        db.writeXML_on_P_Laufwerk()
        db.readDataFromXML(Global.LorroLia.My.MySettings.Default.ZIMOP_pfad)
        Assert.Equal("5.30", db.getNewestSW("MX31").Vtxt)
        Assert.Equal("5.31.2 'beta'", db.getSWDatafromName("MX31", 5, 31, 2).Vtxt)
        Assert.Equal("b's", db.getSWDatafromName("MX31", 5, 31, 2).InternVersion)
        Assert.Equal("Loco's menu", db.getBeschreibung(id, True))
    End Sub

End Class
