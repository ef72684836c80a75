Imports System.IO
Imports Xunit
Imports MeltaLia

''' <summary>
''' Tests that drive Controller against DecoderProgrammer.exe on a StandInLine, then check the
''' states the Controller reaches and the bytes that program kept in its output folder.
''' </summary>
Public Class DecoderTests

    ''' <summary>
    ''' Read once and pasted after --lines as it stands; if PTY_LINES is unset the value is Nothing,
    ''' which &amp; joins as empty text.
    ''' </summary>
    Private Shared ReadOnly Leitungen As String = Environment.GetEnvironmentVariable("PTY_LINES")
    ''' <summary>
    ''' There are fourteen --cv pairs; SearchReadsTypeAndCVs reads them back in this same order, so
    ''' a change here must be matched in both of its lists.
    ''' </summary>
    Private Const CVs As String = "--cv 1=3 --cv 7=30 --cv 65=4 --cv 250=11 --cv 251=12 --cv 252=13 --cv 253=14 --cv 260=21 --cv 261=22 --cv 262=23 --cv 263=24 --cv 29=6 --cv 18=192 --cv 17=200"

    ''' <summary>
    ''' The tests pass "zl" or "decup" as art; StandInLine's constructor returns only after the
    ''' started program has written its "bereit" file.
    ''' </summary>
    Private Shared Function Programmer(ByVal art As String, ByVal decoder As String) As StandInLine
        Return New StandInLine("--programmer " & art & " --lines " & Leitungen & " " & decoder, "DecoderProgrammer.exe")
    End Function

    ''' <summary>
    ''' Polls every 50 ms for up to 60 s and returns the state it stops on, so a timeout gives
    ''' sucheMXDecup rather than DecupGefunden or KeineVerbindung.
    ''' </summary>
    Private Shared Function Verbinde(ByVal c As Controller, ByVal typ As Device_c.DeviceType) As Controller.State_e
        c.connectToMXDecup(typ)
        StandInLine.Warte(60, Function() c.CurrentAction <> Controller.State_e.sucheMXDecup)
        Return c.CurrentAction
    End Function

    Private Shared Function Gefunden(ByVal c As Controller) As Boolean
        c.SucheDecoder()
        Return WiederGefunden(c)
    End Function

    ''' <summary>
    ''' Waits until a search, asked for or started by an update, has ended: the decoder's report sets
    ''' DecoderGefundnen before the search's worker is done, so the state must hold for a second.
    ''' </summary>
    Private Shared Function WiederGefunden(ByVal c As Controller) As Boolean
        ' Both states count as settled, so a search that finds no decoder ends as soon as
        ' DecupGefunden has held for a second, without waiting the full 60 s; only
        ' DecoderGefundnen yields True.
        StandInLine.WarteRuhig(60, Function() c.CurrentAction = Controller.State_e.DecoderGefundnen OrElse c.CurrentAction = Controller.State_e.DecupGefunden)
        Return c.CurrentAction = Controller.State_e.DecoderGefundnen
    End Function

    ''' <summary>The data bytes of a firmware block: count packets of 32.</summary>
    Private Shared Function Blockdaten(ByVal id As Integer, ByVal pakete As Integer) As Byte()
        ' Byte i is (i*7 + id) mod 256, so blocks of different IDs differ; for example, id 201
        ' with 4 packets gives 128 bytes starting 201, 208, 215.
        Return Enumerable.Range(0, pakete * 32).Select(Function(i) CByte((i * 7 + id) And 255)).ToArray()
    End Function

    ''' <summary>
    ''' A software file in the delimited layout ("D"): records ID;start;length;name;V.H;kind, the
    ''' last one ended by ":", then each decoder's block: count, its ID, data.
    ''' </summary>
    Friend Shared Function SoftwareD(ByVal pfad As String, ParamArray ids As Integer()) As String
        ' The length field 000130 is the block's 2 leading bytes plus 128 data bytes; for example,
        ' id 201 gives name MX62 and version 30.5, and only the last id's record ends in ":".
        Dim satz As Func(Of Integer, Integer, String) = Function(id, start) id & ";" & start.ToString("0000000") & ";000130;MX" & (id - 139) & ";30." & (id - 196) & ";1" & If(id = ids.Last, ":", ";")
        ' The start field always has seven digits, so the header length measured with starts of 0
        ' equals the real header's length.
        Dim kopfLaenge As Integer = ("DF;Kopf;" & String.Concat(ids.Select(Function(id) satz(id, 0)))).Length
        Dim kopf As String = "DF;Kopf;"
        Dim bloecke As New List(Of Byte)
        For Each id As Integer In ids
            ' The start is one past the block's zero-based file offset; for IDs 202, 201, 208 the
            ' header is 8+31+31+32 = 102 characters, so the starts are 103, 233 and 363.
            kopf &= satz(id, kopfLaenge + bloecke.Count + 1)
            ' Each block leads with the byte 4 and its ID byte, which are not part of the data
            ' that later tests expect to be received.
            bloecke.AddRange({CByte(4), CByte(id)})
            bloecke.AddRange(Blockdaten(id, 4))
        Next
        File.WriteAllBytes(pfad, Text.Encoding.ASCII.GetBytes(kopf).Concat(bloecke).ToArray())
        Return pfad
    End Function

    ''' <summary>
    ''' The same in the fixed-width layout: ";", then per record ID (3), start (7), length (6), name
    ''' (8), three skipped, kind (1) and ";" or ":".
    ''' </summary>
    Friend Shared Function SoftwareFest(ByVal pfad As String, ParamArray ids As Integer()) As String
        Dim kopf As String = ";"
        Dim bloecke As New List(Of Byte)
        For Each id As Integer In ids
            Dim daten As Byte() = Blockdaten(id, 4)
            ' Each record is 3+7+6+8+4+1 = 29 characters, so the header is 1 + n*29 long; for IDs
            ' 202 and 201 that is 59, giving starts 60 and 190.
            Dim start As Integer = 1 + ids.Length * 29 + bloecke.Count + 1
            ' The ID is written unpadded, so the widths only hold for three-digit IDs; the length
            ' is data plus the 2 leading bytes, which is 130.
            kopf &= id & start.ToString("0000000") & (daten.Length + 2).ToString("000000") & ("MX" & (id - 139)).PadRight(8) & "xxx1" & If(id = ids.Last, ":", ";")
            bloecke.AddRange({CByte(4), CByte(id)})
            bloecke.AddRange(daten)
        Next
        File.WriteAllBytes(pfad, Text.Encoding.ASCII.GetBytes(kopf).Concat(bloecke).ToArray())
        Return pfad
    End Function

    <Fact>
    Public Sub MX31ZLIsFoundAsProgrammer()
        ' The port is closed before a second Controller tries the other device type on the same
        ' line, and that attempt must end in KeineVerbindung.
        Using line As StandInLine = Programmer("zl", "")
            Dim c As New Controller
            Assert.Equal(Controller.State_e.DecupGefunden, Verbinde(c, Device_c.DeviceType.MX31ZLBasis))
            c.getBasis.ClosePort()
            Assert.Equal(Controller.State_e.KeineVerbindung, Verbinde(New Controller, Device_c.DeviceType.MXDecup))
        End Using
    End Sub

    <Fact>
    Public Sub MXDecupIsFoundByItsRtsAnswer()
        Using line As StandInLine = Programmer("decup", "")
            Dim c As New Controller
            Assert.Equal(Controller.State_e.DecupGefunden, Verbinde(c, Device_c.DeviceType.MXDecup))
            c.getBasis.ClosePort()
            Assert.Equal(Controller.State_e.KeineVerbindung, Verbinde(New Controller, Device_c.DeviceType.MX31ZLBasis))
        End Using
    End Sub

    <Fact>
    Public Sub SearchReadsTypeAndCVs()
        ' With --type 208 the test expects MX690, an EE size of 1024 and a sound decoder; the
        ' software number 30.4 matches the values given for CV7 and CV65.
        Using line As StandInLine = Programmer("decup", "--type 208 " & CVs)
            Dim c As New Controller
            Verbinde(c, Device_c.DeviceType.MXDecup)
            Assert.True(Gefunden(c))
            Dim d As Decoder_c = c.getDecoder
            Assert.Equal("MX690", d.getTypInText)
            Assert.Equal(1024, d.EEgröße)
            Assert.True(d.isSoundDecoder)
            ' The expected values line up with CVs: CV n as listed there must read back as its set
            ' value, in the same order.
            Assert.Equal({3, 30, 4, 11, 12, 13, 14, 21, 22, 23, 24, 6, 192, 200},
                         {1, 7, 65, 250, 251, 252, 253, 260, 261, 262, 263, 29, 18, 17}.Select(Function(n) CInt(d(n).Value)))
            Assert.Equal({30S, 4S}, {d.getSWHauptNr, d.getSWNebenNr})
            c.getBasis.ClosePort()
        End Using
    End Sub

    <Fact>
    Public Sub SearchByStartByteTriesEveryProduct()
        Dim ordner As String = NeuerOrdner()
        SchreibeTabellen(ordner)
        Dim produkte As New ZIMOSWDBDataSet.ProduktTypDataTable
        produkte.ReadXml(Path.Combine(ordner, "ProduktTyp.xml"))
        ' The three extra ProduktTyp rows, with 4 in the second column, are written back and
        ' reloaded so that the search sees them among the kind-4 IDs.
        For Each id As Integer In {202, 207, 212}
            produkte.Rows.Add(id, 4, 0, 0, "MX" & id)
        Next
        produkte.WriteXml(Path.Combine(ordner, "ProduktTyp.xml"))
        DBManager.GetInstance.readDataFromXML(ordner)
        ' CV8 does not read 145, so the decoder is looked for by its start byte, the last kind-4 ID.
        Using line As StandInLine = Programmer("decup", "--type 212 --cv 8=0")
            Dim c As New Controller
            Verbinde(c, Device_c.DeviceType.MXDecup)
            Assert.True(Gefunden(c))
            Assert.Equal("MX632", c.getDecoder.getTypInText)
            c.getBasis.ClosePort()
        End Using
    End Sub

    <Fact>
    Public Sub SearchWithoutDecoderGoesBackToTheProgrammer()
        Dim c As New Controller
        ' The same Controller is used on both lines; each line is disposed before the next takes
        ' the same port path.
        Using line As StandInLine = Programmer("zl", "--type 201")
            Verbinde(c, Device_c.DeviceType.MX31ZLBasis)
            Assert.True(Gefunden(c))
            c.getBasis.ClosePort()
        End Using
        ' The decoder found before is gone.
        Using line As StandInLine = Programmer("zl", "")
            Verbinde(c, Device_c.DeviceType.MX31ZLBasis)
            Assert.False(Gefunden(c))
            Assert.Null(c.getDecoder)
            c.getBasis.ClosePort()
        End Using
    End Sub

    <Fact>
    Public Sub UpdateSendsTheDecodersBlock()
        ' The IDs are not in order; GetSWColl is expected to keep file order and take name and
        ' version from each record.
        Dim datei As String = SoftwareD(Path.GetTempFileName(), 202, 201, 208)
        Dim liste = Decup_c.GetSWColl(datei)
        Assert.Equal({"202 MX63 30.6", "201 MX62 30.5", "208 MX69 30.12"}, liste.Select(Function(s) s.Id & " " & s.name & " " & s.Hnr & "." & s.Nrr))
        Using line As StandInLine = Programmer("zl", "--type 201 " & CVs)
            Dim c As New Controller
            ' Without a connection the update must refuse at once.
            Assert.False(c.updateDecoder(datei))
            Verbinde(c, Device_c.DeviceType.MX31ZLBasis)
            Assert.True(Gefunden(c))
            ' The result is ignored; WiederGefunden waits for the search that follows the update.
            c.updateDecoder(datei)
            Assert.True(WiederGefunden(c))
            ' Only ID 201's 128 data bytes must arrive, without the count and ID bytes, and
            ' nothing from the 202 or 208 blocks.
            Assert.Equal(Blockdaten(201, 4), line.Empfangen("firmware.bin"))
            ' A second update on the same Controller sends the block once more, and once only.
            c.updateDecoder(datei)
            Assert.True(WiederGefunden(c))
            Assert.Equal(Blockdaten(201, 4).Concat(Blockdaten(201, 4)), line.Empfangen("firmware.bin"))
            c.getBasis.ClosePort()
        End Using
    End Sub

    <Fact>
    Public Sub BlindReviveSendsTheBlock()
        Dim datei As String = SoftwareFest(Path.GetTempFileName(), 202, 201)
        Using line As StandInLine = Programmer("decup", "--type 201 " & CVs)
            Dim c As New Controller
            Verbinde(c, Device_c.DeviceType.MXDecup)
            ' No wait follows, so the test reads firmware.bin as soon as this call returns.
            c.reanimierenDecoder(datei, Device_c.DeviceType.MX620)
            Assert.Equal(Blockdaten(201, 4), line.Empfangen("firmware.bin"))
            c.getBasis.ClosePort()
        End Using
    End Sub

    <Fact>
    Public Sub SoundProjectIsLoadedIntoTheDecoder()
        Dim zpp As New LorroLia.DatenHandlingSound
        zpp.Sound_array_Flash = Enumerable.Range(0, 1024).Select(Function(i) CByte((i * 13) And 255)).ToArray()
        zpp.zeigerF = 64
        zpp.lenghtF = 1024
        zpp.zeigerE = 1100
        ' The project sets CV n at index n; the asserts below use ee.bin, where index n-1 holds CV
        ' n.
        For Each cv As Integer() In {({1, 9}), ({7, 99}), ({8, 1}), ({29, 14}), ({260, 1}), ({517, 33}), ({600, 44})}
            zpp(cv(0)) = CByte(cv(1))
        Next
        Dim datei As String = Path.GetTempFileName()
        zpp.writeSoundFile(datei)
        Using line As StandInLine = Programmer("decup", "--type 208 " & CVs)
            Dim c As New Controller
            Verbinde(c, Device_c.DeviceType.MXDecup)
            Assert.True(Gefunden(c))
            c.ladeSoundZPP(datei)
            ' A plain wait, not a settled one, for the state to return to DecoderGefundnen after
            ' the load.
            Assert.True(StandInLine.Warte(60, Function() c.CurrentAction = Controller.State_e.DecoderGefundnen))
            Assert.Equal(zpp.Sound_array_Flash, line.Empfangen("flash.bin"))
            Dim ee As Byte() = line.Empfangen("ee.bin")
            ' CV29, CV517 and CV600 take the project's values 14, 33 and 44.
            Assert.Equal({14, 33, 44}, {ee(28), ee(516), ee(599)})
            ' CV1, CV7, CV8 and CV260 keep the decoder's values, even though the project set 9,
            ' 99, 1 and 1.
            Assert.Equal({3, 30, 145, 21}, {ee(0), ee(6), ee(7), ee(259)})
            ' Flash data that end in a short page are not loaded whole, and the load says so.
            c.getDecoder.zpp.Sound_array_Flash = New Byte(299) {}
            Assert.False(c.getDecup.ladeSound(c.getDecoder))
            c.getBasis.ClosePort()
        End Using
    End Sub

    <Fact>
    Public Sub AllCVsAreReadIntoAFile()
        Dim datei As String = Path.GetTempFileName()
        ' The file is deleted so that, in the wait below, its existence shows that ReadCVs has
        ' written it.
        File.Delete(datei)
        ' CV256, the last of the 256 CVs read, is given a value of its own.
        Using line As StandInLine = Programmer("decup", "--type 201 " & CVs & " --cv 256=77")
            Dim c As New Controller
            Verbinde(c, Device_c.DeviceType.MXDecup)
            Assert.True(Gefunden(c))
            ' A file written before must not leave its CV count in the decoder's project.
            c.writeDecoderCVToZPP(Path.GetTempFileName())
            c.ReadCVs(datei)
            ' Both conditions are needed: the file may appear before the Controller is back in
            ' DecoderGefundnen.
            Assert.True(StandInLine.Warte(120, Function() File.Exists(datei) AndAlso c.CurrentAction = Controller.State_e.DecoderGefundnen))
            Dim ee As Byte() = line.Empfangen("ee.bin")
            Dim gelesen As New LorroLia.DatenHandlingSound
            Assert.True(gelesen.readSoundFile(datei))
            Assert.Equal(256, gelesen.Sound_array_E.Count)
            ' CV n in the file must equal ee.bin at index n-1, for CV1 through CV256.
            Assert.Equal(ee.Take(256).ToArray(), Enumerable.Range(1, 256).Select(Function(n) gelesen.CV_Value(n)).ToArray())
            c.getBasis.ClosePort()
        End Using
    End Sub

    <Fact>
    Public Sub LoadCodeIsWrittenToCV260To263()
        Using line As StandInLine = Programmer("zl", "--type 201 " & CVs)
            Dim c As New Controller
            Verbinde(c, Device_c.DeviceType.MX31ZLBasis)
            Assert.True(Gefunden(c))
            Assert.True(c.LoadCodeEinspielen(101, 102, 103, 104))
            ' ee.bin index 259 onward holds CV260 to CV263, which CVs set to 21 to 24 beforehand,
            ' so the new code is visible as a change.
            Assert.Equal(New Byte() {101, 102, 103, 104}, line.Empfangen("ee.bin").Skip(259).Take(4).ToArray())
            c.getBasis.ClosePort()
        End Using
    End Sub

End Class
