Imports System.IO
Imports Xunit
Imports MeltaLia

Public Class ZircTests

    ''' <summary>
    ''' Loads fresh tables carrying the given ZIRC version; the list is returned right after
    ''' CheckNewZIRC, so only ZIRCUpdate events raised during that call are counted.
    ''' </summary>
    Private Shared Function Meldungen(ByVal zircVersion As String) As List(Of String())
        Dim ordner As String = NeuerOrdner()
        SchreibeTabellen(ordner, zircVersion)
        DBManager.GetInstance.readDataFromXML(ordner)
        Dim gemeldet As New List(Of String())
        Dim c As New Controller
        AddHandler c.ZIRCUpdate, Sub(pfad, aktuell, neu) gemeldet.Add({pfad, aktuell, neu})
        c.CheckNewZIRC()
        Return gemeldet
    End Function

    <Fact>
    Public Sub NewerZircIsReportedWithItsInstaller()
        Dim meldung As String() = Assert.Single(Meldungen("1.2.3"))
        ' Versions are reported with two digits per part, and the installer path is joined with a
        ' backslash; version 1.0.0 raises no report.
        Assert.Equal({DataPool_c.getFWDir & "\zirc_setup_0.exe", "01.00.00", "01.02.03"}, meldung)
        Assert.Empty(Meldungen("1.0.0"))
    End Sub

    <Fact>
    Public Sub ControllerSyncsTheDatabaseIntoFWDir()
        ' The update server is pointed at the local address that LocalServer.Http serves from
        ' UpdateServerOrdner.
        Global.LorroLia.My.MySettings.Default("UpdateServer") = "127.0.0.1"
        Dim c As New Controller
        ' FWDir is removed first, so the two files checked below can only come from the sync.
        If Directory.Exists(DataPool_c.getFWDir) Then Directory.Delete(DataPool_c.getFWDir, True)
        Using LocalServer.Http(UpdateServerOrdner())
            Assert.True(c.DBabgleich())
            WarteAufAbgleich()
        End Using
        Assert.Equal(DBManager.DBAnzeigeState.Finish, c.getDBState)
        Assert.True(File.Exists(Path.Combine(DataPool_c.getFWDir, "mx31_0531.zip")))
        Assert.True(File.Exists(Path.Combine(DataPool_c.getFWDir, "SWVersion.xml")))
    End Sub

End Class
