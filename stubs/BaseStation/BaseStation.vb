' Stand-in for a command station (MX1 2000, MX1 EC or MX31ZL base) and the handhelds behind it,
' written from what the back end sends and checks. It talks on standard input and output, which
' socat joins to a pty that the back end opens as /dev/ttyUSB0:
'
'   socat pty,raw,echo=0,link=/dev/ttyUSB0 EXEC:"mono BaseStation.exe ARGS"
'
' ARGS: --model 1|2|3 (MX1 2000, MX1 EC, MX31ZL base) --sw H.N --can N (0 to 65535) --out FOLDER
'       --handheld TYPE-CAN-H.N (TYPE 33 MX21, 34 MXFU, 35 MX31, 36 MX31ZL; repeatable)
'       --boot (starts as a base in its boot loader, for the revive)
'       --nak K (refuses each firmware row K times before it takes it)
'       --badcrc (long frames carry a wrong CRC-16)
'       --stall (before the first handheld search's replies, the start of a frame and 2 s of silence)
' It answers the port scan ("Z" CR), the identification and the handheld search, plays each
' handheld's side of an update, revive or language load, and takes the base's own firmware rows.
' What it receives is kept in FOLDER: rows.bin (the accepted 21-byte firmware rows, in order) and
' handheld-CAN.bin (the data bytes of the last transfer to that handheld). An empty file "bereit"
' there says that it has started.
Imports System.IO
Imports System.Threading

Module BaseStation

    Const SOH As Byte = 1
    Const DLE As Byte = &H10
    Const EOT As Byte = &H17
    Const ACK As Byte = 6
    Const NAK As Byte = &H15
    Const CHALLENGE As Byte = &HC5

    Private ReadOnly ausgabe As Stream = Console.OpenStandardOutput()
    Private ReadOnly eingabe As Stream = Console.OpenStandardInput()
    Private model As Byte = 1
    Private swHaupt As Byte = 1, swNeben As Byte = 0, canNummer As Integer = 1
    Private crcFalsch As Boolean = False
    Private stocken As Boolean = False
    Private ordner As String = "."
    Private ReadOnly handhelds As New List(Of Byte())
    Private bootModus As Boolean = False
    Private nakVorAck As Integer = 0
    Private verweigert As Integer = 0
    Private frameID As Byte = 0

    ' The handheld transfer in progress.
    Private ziel As Byte
    Private sprache As Boolean
    Private rest As Integer
    Private datei As FileStream

    Sub Main(ByVal args As String())
        For i As Integer = 0 To args.Length - 1
            Select Case args(i)
                Case "--model" : model = CByte(args(i + 1))
                Case "--sw"
                    swHaupt = CByte(args(i + 1).Split("."c)(0))
                    swNeben = CByte(args(i + 1).Split("."c)(1))
                Case "--can" : canNummer = CInt(args(i + 1))
                Case "--out" : ordner = args(i + 1)
                Case "--handheld"
                    Dim t As String() = args(i + 1).Split("-"c)
                    handhelds.Add({CByte(t(0)), CByte(t(1)), CByte(t(2).Split("."c)(0)), CByte(t(2).Split("."c)(1))})
                Case "--boot" : bootModus = True
                Case "--nak" : nakVorAck = CInt(args(i + 1))
                Case "--badcrc" : crcFalsch = True
                Case "--stall" : stocken = True
            End Select
        Next
        Directory.CreateDirectory(ordner)
        File.WriteAllBytes(Path.Combine(ordner, "bereit"), New Byte() {})
        If bootModus Then
            Dim bootText As New Thread(AddressOf SendeBootText) With {.IsBackground = True}
            bootText.Start()
            WarteAufDownload()
        End If
        Do
            Dim b As Integer = eingabe.ReadByte()
            If b < 0 Then Exit Do
            If b = SOH Then
                Dim frame As List(Of Byte) = LeseFrame()
                If frame IsNot Nothing Then Bearbeite(frame)
            ElseIf b = &H21 Then
                NimmZeile()
            ElseIf b = AscW("Z"c) Then
                If eingabe.ReadByte() = 13 Then Sende(Text.Encoding.ASCII.GetBytes("Z V" & swHaupt & "." & swNeben & " OK" & vbCr))
            End If
        Loop
    End Sub

    Private Sub Sende(ByVal bytes As Byte())
        SyncLock ausgabe
            ausgabe.Write(bytes, 0, bytes.Length)
            ausgabe.Flush()
        End SyncLock
    End Sub

    Private Sub SendeBootText()
        Do While bootModus
            Sende(Text.Encoding.ASCII.GetBytes("MX1 Bootloader" & vbCrLf))
            Thread.Sleep(200)
        Loop
    End Sub

    Private Sub WarteAufDownload()
        Dim empfangen As String = ""
        Do While Not empfangen.Contains("Download")
            Dim b As Integer = eingabe.ReadByte()
            If b < 0 Then End
            empfangen &= ChrW(b)
        Loop
        bootModus = False
        Thread.Sleep(250)
        ' The answer comes in two pieces, as a serial line may deliver it.
        Sende(Text.Encoding.ASCII.GetBytes("DDown"))
        Thread.Sleep(50)
        Sende(Text.Encoding.ASCII.GetBytes("load" & vbCrLf))
    End Sub

    ''' <summary>
    ''' A firmware row: &amp;H21, three address bytes, 16 data bytes and the sum of bytes 1 to 19.
    ''' </summary>
    Private Sub NimmZeile()
        Dim zeile(20) As Byte
        zeile(0) = &H21
        For i As Integer = 1 To 20
            Dim b As Integer = eingabe.ReadByte()
            If b < 0 Then End
            zeile(i) = CByte(b)
        Next
        Dim summe As Integer = 0
        For i As Integer = 1 To 19
            summe += zeile(i)
        Next
        If (summe And 255) = zeile(20) AndAlso verweigert >= nakVorAck Then
            verweigert = 0
            Using rows As New FileStream(Path.Combine(ordner, "rows.bin"), FileMode.Append)
                rows.Write(zeile, 0, zeile.Length)
            End Using
            Sende({ACK})
        Else
            verweigert += 1
            Sende({NAK})
        End If
    End Sub

    ''' <summary>
    ''' Reads the rest of a short frame after its first SOH and gives ID and payload, unescaped;
    ''' Nothing when the second SOH is missing or the CRC does not match.
    ''' </summary>
    Private Function LeseFrame() As List(Of Byte)
        If eingabe.ReadByte() <> SOH Then Return Nothing
        Dim daten As New List(Of Byte)
        Do
            Dim b As Integer = eingabe.ReadByte()
            If b < 0 Then End
            If b = EOT Then Exit Do
            If b = DLE Then b = eingabe.ReadByte() Xor 32
            daten.Add(CByte(b))
        Loop
        If daten.Count < 2 Then Return Nothing
        Dim crc As Byte = daten(daten.Count - 1)
        daten.RemoveAt(daten.Count - 1)
        If Crc8(daten) <> crc Then Return Nothing
        Return daten
    End Function

    Private Function Crc8(ByVal daten As IEnumerable(Of Byte)) As Byte
        Dim crc As Integer = 255
        For Each b As Byte In daten
            crc = crc Xor b
            For i As Integer = 1 To 8
                If (crc And 1) <> 0 Then crc = (crc >> 1) Xor &H8C Else crc >>= 1
            Next
        Next
        Return CByte(crc)
    End Function

    Private Function Crc16(ByVal daten As IEnumerable(Of Byte)) As Integer
        Dim crc As Integer = &HFFFF
        For Each b As Byte In daten
            crc = crc Xor (CInt(b) << 8)
            For i As Integer = 1 To 8
                If (crc And &H8000) <> 0 Then crc = ((crc << 1) Xor &H1021) And &HFFFF Else crc = (crc << 1) And &HFFFF
            Next
        Next
        Return crc
    End Function

    Private Sub Escape(ByVal frame As List(Of Byte), ByVal b As Byte)
        If b = SOH Or b = DLE Or b = EOT Then
            frame.Add(DLE)
            frame.Add(b Xor CByte(32))
        Else
            frame.Add(b)
        End If
    End Sub

    ''' <summary>
    ''' A short frame: SOH SOH, ID and payload escaped, CRC-8, EOT.
    ''' </summary>
    Private Sub SendeKurz(ByVal id As Byte, ByVal nutzdaten As Byte())
        Dim daten As New List(Of Byte) From {id}
        daten.AddRange(nutzdaten)
        Dim frame As New List(Of Byte) From {SOH, SOH}
        For Each b As Byte In daten
            Escape(frame, b)
        Next
        Escape(frame, Crc8(daten))
        frame.Add(EOT)
        Sende(frame.ToArray())
    End Sub

    ''' <summary>
    ''' A long frame: SOH SOH, four header bytes (the fourth says that four bytes lead), the body
    ''' escaped, the CRC-16 (CCITT: start &amp;HFFFF, polynomial &amp;H1021, high byte first) of
    ''' header and body, escaped, EOT.
    ''' </summary>
    Private Sub SendeLang(ByVal art As Byte, ByVal body As Byte())
        Dim daten As New List(Of Byte) From {&H80, 0, art, 4}
        daten.AddRange(body)
        Dim crc As Integer = Crc16(daten)
        If crcFalsch Then crc = crc Xor 1
        daten.AddRange({CByte(crc >> 8), CByte(crc And 255)})
        Dim frame As New List(Of Byte) From {SOH, SOH}
        For Each b As Byte In daten
            Escape(frame, b)
        Next
        frame.Add(EOT)
        Sende(frame.ToArray())
    End Sub

    Private Sub AntwortHandheld(ByVal ParamArray nutzdaten As Byte())
        frameID = CByte((frameID + 1) And 255)
        SendeKurz(frameID, (New Byte() {32, 15}).Concat(nutzdaten).ToArray())
    End Sub

    Private Function Gleich(ByVal p As List(Of Byte), ParamArray anfang As Byte()) As Boolean
        If p.Count < anfang.Length Then Return False
        For i As Integer = 0 To anfang.Length - 1
            If p(i) <> anfang(i) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' frame holds the sender's ID, then the payload.
    ''' </summary>
    Private Sub Bearbeite(ByVal frame As List(Of Byte))
        Dim p As List(Of Byte) = frame.Skip(1).ToList()
        If frame(0) = 1 AndAlso p.Count = 1 AndAlso p(0) = 0 AndAlso datei Is Nothing Then
            ' The identification query: an answer whose raw ID byte is 128 (newer escapes).
            Dim fuell As Byte = 0
            Do While {SOH, DLE, EOT}.Contains(Crc8({CByte(128), CByte(0), fuell}))
                fuell += CByte(1)
            Loop
            SendeKurz(128, {0, fuell})
        ElseIf Gleich(p, &H10, 13, 0) Then
            SendeLang(13, {CByte(canNummer >> 8), CByte(canNummer And 255), model, 0, 0, 0, 0, swHaupt, swNeben})
        ElseIf Gleich(p, &H10, &HE) AndAlso p.Count = 3 Then
            If stocken Then
                stocken = False
                Sende({SOH, SOH, &H80, 0, 14})
                Thread.Sleep(2000)
            End If
            For Each h As Byte() In handhelds.Where(Function(x) x(0) = p(2))
                ' 24 data bytes: with header and CRC-16 the frame is longer than any short frame.
                SendeLang(14, New Byte() {h(0), 0, h(1), h(2), h(3)}.Concat(New Byte(18) {}).ToArray())
            Next
            SendeLang(14, New Byte() {0, 0, 254}.Concat(New Byte(20) {}).ToArray())
        ElseIf Gleich(p, &H10, &HF, &H40) AndAlso handhelds.Count > 0 Then
            ziel = handhelds(0)(1)
        ElseIf Gleich(p, &H10, &HF, 1, 0, 1, &HFF) Then
            AntwortHandheld(0, 0, 2)
        ElseIf Gleich(p, &H10, &HF, 1, 0, 2) AndAlso p.Count = 7 Then
            ziel = p(5)
            AntwortHandheld(0, 0, 2)
        ElseIf Gleich(p, &H10, &HF, 1, 0, &HA2, 2, 0) Then
            AntwortHandheld(0, 0, 0, CHALLENGE)
        ElseIf Gleich(p, &H10, &HF, 1, 0, &H83, 2, 0) AndAlso p.Count = 8 AndAlso p(7) = (CHALLENGE And &HBF) Then
            AntwortHandheld(0, 0, &H81, 0)
        ElseIf Gleich(p, &H10, &HF, 1, 0, &H27) AndAlso p.Count = 12 Then
            sprache = p(5) = 1
            rest = ((CInt(p(9)) << 16) Or (CInt(p(10)) << 8) Or p(11)) - ((CInt(p(6)) << 16) Or (CInt(p(7)) << 8) Or p(8))
            datei = New FileStream(Path.Combine(ordner, "handheld-" & ziel & ".bin"), FileMode.Create)
            AntwortHandheld(0, 0, 32)
        ElseIf Gleich(p, &H10, &HF, 1, 0, &H48) AndAlso p.Count = 13 AndAlso datei IsNot Nothing Then
            Dim daten As Byte() = p.Skip(5).ToArray()
            If daten.All(Function(b) b = If(sprache, 0, 255)) Then
                rest = 0
            Else
                datei.Write(daten, 0, 8)
                datei.Flush()
                rest -= 8
            End If
            If rest <= 0 Then
                datei.Close()
                datei = Nothing
                AntwortHandheld(0, 0, 65, 0)
            Else
                AntwortHandheld(0, 0, 65, 2)
            End If
        End If
    End Sub

End Module
