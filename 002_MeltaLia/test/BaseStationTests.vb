Imports System.IO
Imports Xunit
Imports MeltaLia

Public Class BaseStationTests

    Private Const Handhelds As String = "--handheld 35-3-5.31 --handheld 33-4-2.10 --handheld 36-9-1.2"

    Private Shared Function Verbunden(ByVal c As Controller) As Boolean
        StandInLine.Warte(60, Function() c.CurrentAction = Controller.State_e.BasisgerätGefunden OrElse c.CurrentAction = Controller.State_e.KeineVerbindung)
        Return c.CurrentAction = Controller.State_e.BasisgerätGefunden
    End Function

    Private Shared Function Verbinde(ByVal c As Controller) As Boolean
        c.connectTOBasis(StandInLine.Port, IO.Ports.Handshake.None)
        Return Verbunden(c)
    End Function

    ''' <summary>Runs the four handheld searches and waits until the last one is done.</summary>
    Private Shared Sub Suche(ByVal c As Controller)
        c.sucheFahrpult(True, True, True, True)
        StandInLine.WarteRuhig(30, Function() c.CurrentAction = Controller.State_e.FahrpulteSucheAbgeschlossen)
    End Sub

    ''' <summary>The data bytes of FirmwareFiles.HexText(zeilen), in order.</summary>
    Private Shared Function HexDaten(ByVal zeilen As Integer) As Byte()
        Return Enumerable.Range(0, zeilen * 16).Select(Function(x) CByte(x And 255)).ToArray()
    End Function

    ''' <summary>The data bytes of the firmware rows the stand-in took.</summary>
    Private Shared Function ZeilenDaten(ByVal rows As Byte()) As Byte()
        Return Enumerable.Range(0, rows.Length \ 21).SelectMany(Function(r) rows.Skip(r * 21 + 4).Take(16)).ToArray()
    End Function

    <Fact>
    Public Sub ScanFindsTheBaseAndItsData()
        Using line As New StandInLine("--model 1 --sw 4.5 --can 300")
            Dim c As New Controller
            c.connectTOBasis()
            Assert.True(Verbunden(c))
            Assert.Equal(Device_c.DeviceType.MX1_2000, c.getBasis.getTyp)
            Assert.Equal("MX1 2000", c.getBasis.myAnzeigeTyp)
            Assert.Equal({4S, 5S, 300S}, {c.getBasis.getSWHauptNr, c.getBasis.getSWNebenNr, c.getBasis.getCanNum})
            c.getBasis.ClosePort()
        End Using
    End Sub

    <Fact>
    Public Sub ForcedPortFindsTheBase()
        Using line As New StandInLine("--model 2 --sw 3.1 --can 12")
            Dim c As New Controller
            c.connectTOBasis(StandInLine.Port, IO.Ports.Handshake.RequestToSend)
            Assert.True(Verbunden(c))
            Assert.Equal(Device_c.DeviceType.MX1EC, c.getBasis.getTyp)
            Assert.Equal({3S, 1S, 12S}, {c.getBasis.getSWHauptNr, c.getBasis.getSWNebenNr, c.getBasis.getCanNum})
            Directory.CreateDirectory(DataPool_c.getDataDir)
            DataPool_c.GetInstance.sichereDaten()
            c.getBasis.ClosePort()
            ' The connection reports its success to its caller and in its event.
            Dim basis As New MX1_c(StandInLine.Port, IO.Ports.Handshake.None)
            Dim gemeldet As Boolean = False
            AddHandler basis.Basisgerät_gefunden, Sub(s, e) gemeldet = e
            Assert.True(basis.connect())
            Assert.True(gemeldet)
            basis.ClosePort()
        End Using
        Dim daten As XElement = XElement.Load(DataPool_c.getDataDir & "\ZIRC.xml").Element("Verbindungsdaten")
        Assert.Equal("2", daten.@Handshake)
    End Sub

    <Fact>
    Public Sub ScanWithoutABaseEndsWithoutConnection()
        Dim c As New Controller
        c.connectTOBasis()
        Assert.False(Verbunden(c))
        ' A base whose device data fail their CRC-16 is not taken.
        Using line As New StandInLine("--model 2 --sw 3.1 --can 12 --badcrc")
            Assert.False(Verbinde(c))
            c.getBasis.ClosePort()
        End Using
    End Sub

    <Fact>
    Public Sub SearchFindsEveryHandheld()
        ' The base stalls once in the middle of a frame; the frames after it still count.
        Using line As New StandInLine("--model 2 --sw 3.1 --can 12 --stall " & Handhelds)
            Dim c As New Controller
            Assert.True(Verbinde(c))
            Suche(c)
            Assert.Equal(Controller.State_e.FahrpulteSucheAbgeschlossen, c.CurrentAction)
            Dim gefunden = c.getDevice.Cast(Of MX31x_MXFU_MX21_c).Where(Function(d) d IsNot Nothing).Select(Function(d) d.getTypInText & " " & d.getCanNum & " " & d.getSWHauptNr & "." & d.getSWNebenNr)
            Assert.Equal({"MX31 3 5.31", "MX21 4 10.0", "MX31ZL 9 1.2"}, gefunden)
            c.getBasis.ClosePort()
        End Using
    End Sub

    <Fact>
    Public Sub BaseFirmwareRowsArriveInOrder()
        ' A short last record and a start address record, as toolchains write them.
        ZipInFWDir("MX1FW_EC0408.zip", "mx1_ec.hex", HexText(40).Replace(":00000001FF", HexLine(0, 640, {1, 2, 3, 4, 5, 6, 7, 8}) & vbCrLf & HexLine(5, 0, {0, 0, 1, 0}) & vbCrLf & ":00000001FF"))
        ZipInFWDir("MX1FW_EC0409.zip", "mx1_ec.hex", HexText(4).Replace(":00000001FF", "kaputt"))
        Dim erwartet As Byte() = HexDaten(40).Concat({1, 2, 3, 4, 5, 6, 7, 8}).Concat(Enumerable.Repeat(CByte(255), 8)).ToArray()
        ' The GUI may set the protocol delegate alone.
        Dim protokoll As New Concurrent.ConcurrentQueue(Of String)
        Log_c.setDelegate = New Log_c.DelegateStruct With {.Protokolldelegate = AddressOf protokoll.Enqueue}
        Try
            Log_c.writeProtokoll("Start")
            Using line As New StandInLine("--model 2 --sw 3.1 --can 12")
                Dim c As New Controller
                Assert.True(Verbinde(c))
                c.updateMX1("MX1FW_EC0408.zip")
                Assert.True(StandInLine.Warte(60, Function() c.GlobalProgress = 100))
                Assert.Equal(erwartet, ZeilenDaten(line.Empfangen("rows.bin")))
                ' After a reconnect, a file with a bad line sends nothing, and the last update does not run again.
                Assert.True(Verbinde(c))
                c.updateMX1("MX1FW_EC0409.zip")
                Threading.Thread.Sleep(3000)
                Assert.Equal(erwartet, ZeilenDaten(line.Empfangen("rows.bin")))
                Assert.Single(protokoll, "MX1 Update fertig")
                Assert.DoesNotContain(protokoll, Function(z) z.StartsWith("MX1 Update abgebrochen"))
                ' A revive prepared now closes this connection's port first.
                Dim alt As Basis_alt_c = c.getBasis
                Assert.True(c.reanimierenMX1Vorbereiten("MX1FW_EC0408.zip", Device_c.DeviceType.MX1EC, StandInLine.Port))
                Assert.False(alt.isOpen)
            End Using
        Finally
            Log_c.setDelegate = New Log_c.DelegateStruct
        End Try
    End Sub

    <Fact>
    Public Sub RevivedBaseTakesTheRows()
        ZipInFWDir("MX1FW_2K0409.zip", "mx1_2k.hex", HexText(20))
        ' The stand-in refuses each row once, so every row is sent again before it is taken.
        Using line As New StandInLine("--boot --nak 1")
            Dim c As New Controller
            Assert.True(c.reanimierenMX1Vorbereiten("MX1FW_2K0409.zip", Device_c.DeviceType.MX1_2000, StandInLine.Port))
            c.reanimierenMX1Start()
            Assert.True(StandInLine.Warte(60, Function() c.GlobalProgress = 100))
            Assert.Equal(HexDaten(20), ZeilenDaten(line.Empfangen("rows.bin")))
            c.getBasis.ClosePort()
        End Using
    End Sub

    <Fact>
    Public Sub HandheldUpdateSendsTheFirmware()
        ZipInFWDir("mx31_firmware_0532.zip", "mx31_0532.hex", HexText(12))
        Using line As New StandInLine("--model 2 --sw 3.1 --can 12 " & Handhelds)
            Dim c As New Controller
            Assert.False(c.updateFahrbult("mx31_firmware_0532.zip", 3))
            Assert.True(Verbinde(c))
            Suche(c)
            ' A file for another handheld starts nothing, and the handheld stays ready.
            ZipInFWDir("mx21_firmware_0211.zip", "mx21_0211.hex", HexText(12))
            Assert.False(c.updateFahrbult("mx21_firmware_0211.zip", 3))
            Assert.Equal(Controller.State_e.FahrpulteSucheAbgeschlossen, c.CurrentAction)
            ' No range is known for an MX21: its update stops after the handshake, with nothing sent.
            c.updateFahrbult("mx21_firmware_0211.zip", 4)
            Assert.True(StandInLine.Warte(30, Function() c.CurrentAction = Controller.State_e.FahrpulteSucheAbgeschlossen))
            Assert.Empty(line.Empfangen("handheld-4.bin"))
            c.updateFahrbult("mx31_firmware_0532.zip", 3)
            Assert.Equal(Controller.State_e.updateFahrpult, c.CurrentAction)
            Assert.True(StandInLine.Warte(60, Function() c.CurrentAction = Controller.State_e.FahrpulteSucheAbgeschlossen))
            Assert.Equal(HexDaten(12), line.Empfangen("handheld-3.bin"))
            ' A second transfer to the same handheld runs as well.
            File.Delete(Path.Combine(line.Ordner, "handheld-3.bin"))
            c.updateFahrbult("mx31_firmware_0532.zip", 3)
            Assert.True(StandInLine.Warte(60, Function() c.CurrentAction = Controller.State_e.FahrpulteSucheAbgeschlossen))
            Assert.Equal(HexDaten(12), line.Empfangen("handheld-3.bin"))
            c.getBasis.ClosePort()
        End Using
    End Sub

    ''' <summary>
    ''' Writes the language zip and gives each line as SprachenLaden prepares it: its length byte, the
    ''' text cut or padded with spaces to that length less one, and a NUL; ü goes out as the
    ''' handheld's character &amp;H81.
    ''' </summary>
    Private Shared Function Sprache(ByVal zip As String, ByVal zeilen As String()) As List(Of Byte)
        File.Delete(zip)
        Using archiv As Compression.ZipArchive = Compression.ZipFile.Open(zip, Compression.ZipArchiveMode.Create)
            Using w As New StreamWriter(archiv.CreateEntry("sprache.mxt").Open(), Text.Encoding.Default)
                w.Write(String.Join(vbCrLf, zeilen) & vbCrLf)
            End Using
        End Using
        Dim erwartet As New List(Of Byte)
        For Each z As String In zeilen.Skip(1)
            Dim laenge As Integer = CInt(z.Substring(0, 2))
            Dim text As String = z.Substring(3).PadRight(laenge - 1).Substring(0, laenge - 1)
            erwartet.Add(CByte(laenge))
            erwartet.AddRange(text.Select(Function(ch) If(ch = "ü"c, CByte(&H81), CByte(AscW(ch)))))
            erwartet.Add(0)
        Next
        Return erwartet
    End Function

    <Fact>
    Public Sub LanguagesReachTheHandheld()
        Dim ordner As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(ordner)
        Dim zip As String = Path.Combine(ordner, "sprache.zip")
        Using line As New StandInLine("--model 2 --sw 3.1 --can 12 " & Handhelds)
            Dim c As New Controller
            Assert.True(Verbinde(c))
            Suche(c)
            ' Two loads one after the other on one handheld, from the same zip path: each text arrives alone.
            For Each zeilen As String() In {({"Deutsch", "10 Start", "12 Einstellungen", "08 Zürich", "16 Fahrstrasse", "05 Zu lang"}),
                                            ({"Francais", "10 Demarrer", "14 Parametres"})}
                Dim erwartet As List(Of Byte) = Sprache(zip, zeilen)
                c.ladeSprachen(zip, 3, 1)
                Assert.True(StandInLine.Warte(60, Function() c.CurrentAction = Controller.State_e.FahrpulteSucheAbgeschlossen))
                Dim empfangen As Byte() = line.Empfangen("handheld-3.bin")
                Assert.Equal(erwartet, empfangen.Take(erwartet.Count))
                Assert.True(empfangen.Length - erwartet.Count < 8 AndAlso empfangen.Skip(erwartet.Count).All(Function(b) b = 0))
            Next
            c.getBasis.ClosePort()
        End Using
    End Sub

    <Fact>
    Public Sub RevivedHandheldTakesTheFirmware()
        ZipInFWDir("mx31_firmware_0533.zip", "mx31_0533.hex", HexText(6))
        Using line As New StandInLine("--model 2 --sw 3.1 --can 12 " & Handhelds)
            Dim c As New Controller
            Assert.True(Verbinde(c))
            c.reanimierenFahrpult("mx31_firmware_0533.zip", Device_c.DeviceType.MX31)
            Assert.True(StandInLine.Warte(60, Function() c.CurrentAction = Controller.State_e.FahrpulteSucheAbgeschlossen))
            Assert.Equal(HexDaten(6), line.Empfangen("handheld-3.bin"))
            c.getBasis.ClosePort()
        End Using
    End Sub

    <Fact>
    Public Sub ConnectionDataAndSniffLogAreSaved()
        Dim pool As DataPool_c = DataPool_c.GetInstance ' getDataDir needs an instance
        Directory.CreateDirectory(DataPool_c.getDataDir)
        File.Delete(DataPool_c.getDataDir & "\sniff.txt")
        Global.MeltaLia.My.MySettings.Default("sniff") = True
        Try
            Using line As New StandInLine("--model 2 --sw 3.1 --can 12 " & Handhelds)
                Dim c As New Controller
                Assert.True(Verbinde(c))
                Suche(c)
                DataPool_c.GetInstance.sichereDaten()
                c.getBasis.ClosePort()
            End Using
        Finally
            Global.MeltaLia.My.MySettings.Default("sniff") = False
        End Try
        Dim daten As XElement = XElement.Load(DataPool_c.getDataDir & "\ZIRC.xml").Element("Verbindungsdaten")
        Assert.Equal({StandInLine.Port, "38400", "2"}, {daten.@ComPort, daten.@ComSpeed, daten.@Handshake})
        Dim log As String = File.ReadAllText(DataPool_c.getDataDir & "\sniff.txt")
        Assert.Contains("Write 01 01 ", log)
        Assert.Contains("Read  01 01 ", log)
        ' Bytes read one at a time stand on lines of their own: the identification's reply.
        Dim einzeln As String = String.Concat(log.Split({vbCrLf, vbLf}, StringSplitOptions.None).Where(Function(z) z.Length = 9 AndAlso z.StartsWith("Read  ")).Select(Function(z) z.Substring(6)))
        Assert.Contains("01 01 80 00 00 B0 17 ", einzeln)
    End Sub

End Class
