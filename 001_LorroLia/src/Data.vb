' Keeps CV values in memory and moves them between a binary sound file, XML set files and the
' program. CV_c holds one CV byte with its number, splits that number into the stored high and low
' address bytes, reads single bits or decimal digits of the value, and has eight slots that tag it
' as a member of named sets. DatenHandlingSound.readSoundFile parses a 38-byte big-endian header
' whose pointers locate the flash block, the CV records and the sound-name records, and fills
' Sound_array_Flash, Sound_array_E and SoundNamen; writeSoundFile writes the same fields and
' blocks back from those members. The default property, storeInArray and ReadCVsetfromFile change
' entries of Sound_array_E, while WriteCVsetToFile and ReadCVsetfromFile exchange set slots as
' XML. getname needs SoundNamen from a prior readSoundFile, and storeInArray only changes CVs
' already in the list.
Imports System.Threading.Thread

''' <summary>
''' One CV: a value byte plus its number, where the stored file address is always CvNumber - 1 split
''' into AdrHi and AdrLo.
''' </summary>
Public Class CV_c

    ''' <summary>
    ''' Eight set slots. A slot whose cvset is non counts as free, and non is also the default, so a
    ''' new CV_c starts with all slots free.
    ''' </summary>
    Friend CvSet(7) As cv_s

    Public Enum CVsets
        non = 0
        Licht = 1
        Motor = 2
        Rauch = 3
        Anlage = 4
    End Enum

    ''' <summary>
    ''' One set membership: the set, a mask, and the two strings that WriteCVsetToFile writes as the
    ''' D and E child elements.
    ''' </summary>
    Public Structure cv_s
        Dim cvset As CVsets
        Dim cvmask As Byte
        Dim erklaerungD As String
        Dim erklaerungE As String
    End Structure


    Private Wert As Byte
    Private CvNumber As Integer

    ReadOnly Property Number() As Integer
        Get
            Return CvNumber
        End Get
    End Property

    ReadOnly Property HexNummer() As Integer
        Get
            Return CvNumber - 1
        End Get
    End Property

    ''' <summary>
    ''' High byte of CvNumber - 1, so that AdrHi * 256 + AdrLo rebuilds the number the
    ''' three-argument constructor takes. Example: CvNumber 256 gives 256 &gt;&gt; 8 = 1, but AdrLo
    ''' is 255, so this returns 0 and the pair is 0x00FF = 255.
    ''' </summary>
    ReadOnly Property AdrHi() As Byte
        Get
            If CvNumber = 1023 Then Sleep(1)
            Dim adr As Integer
            Dim ergebnis As Byte
            adr = CvNumber
            ergebnis = CByte(255 And (adr >> 8))
            If (ergebnis <> 0 AndAlso AdrLo = 255) Then
                Return ergebnis - 1
            Else
                Return ergebnis
            End If
        End Get
    End Property

    ''' <summary>
    ''' Low byte of CvNumber - 1. Example: CvNumber 513 gives 512 And 255 = 0, paired with AdrHi 2.
    ''' </summary>
    ReadOnly Property AdrLo As Byte
        Get
            Return 255 And (CvNumber - 1)
        End Get
    End Property

    Property Value() As Byte
        Get
            Return Wert
        End Get
        Set(ByVal val As Byte)
            Wert = val
        End Set
    End Property

    ''' <summary>
    ''' Tens digit of Value, from truncating divisions. Example: Value 237 gives 237 / 10 -&gt; 23
    ''' and 237 / 100 -&gt; 2, so the tens digit is 23 - 20 = 3. The two sibling properties return
    ''' the ones digit 7 and the hundreds digit 2 from the same steps.
    ''' </summary>
    ReadOnly Property getZehneerstelle() As Integer
        Get
            Dim zahl As Integer
            zahl = Value
            Dim wert100, wertEiner, wertZehner As Integer
            wertZehner = Int(Value / 10)
            wert100 = Int(Value / 100)
            wertEiner = zahl - wertZehner * 10
            wertZehner = wertZehner - wert100 * 10

            Return wertZehner
        End Get
    End Property

    ReadOnly Property getEinerstelle() As Integer
        Get
            Dim zahl As Integer
            zahl = Value
            Dim wert100, wertEiner, wertZehner As Integer
            wertZehner = Int(Value / 10)
            wert100 = Int(Value / 100)
            wertEiner = zahl - wertZehner * 10
            wertZehner = wertZehner - wert100 * 10
            Return wertEiner
        End Get
    End Property

    ReadOnly Property getHunderterstelle() As Integer
        Get
            Dim zahl As Integer
            zahl = Value
            Dim wert100, wertEiner, wertZehner As Integer
            wertZehner = Int(Value / 10)
            wert100 = Int(Value / 100)
            wertEiner = zahl - wertZehner * 10
            'Zehnerstelle
            wertZehner = wertZehner - wert100 * 10
            Return wert100
        End Get
    End Property

    ''' <summary>
    ''' Reads or changes one bit of the value. Only the low three bits of bitNum count, so bit 9
    ''' addresses bit 1.
    ''' </summary>
    Property bit(ByVal bitNum As Integer) As Boolean

        Get
            Dim bitmaske As Byte = 1
            Dim x As Byte
            bitmaske = bitmaske << (bitNum And &H7)
            x = bitmaske And Wert
            x = x >> (bitNum And &H7)
            Return x <> 0
        End Get

        Set(ByVal newvalue As Boolean)
            Dim bitmaske As Byte = 1

            bitmaske = bitmaske << (bitNum And &H7)
            If newvalue = True Then
                Wert = Wert Or bitmaske
            Else
                ' Clearing works by inverting the one-bit mask and ANDing it in. Example: Wert
                ' 0x07 with bit(1) = False gives mask 0x02, inverted to 0xFD, and the result is
                ' 0x05.
                bitmaske = Not bitmaske
                Wert = Wert And bitmaske
            End If
        End Set

    End Property


    Public Sub New(ByVal val As Byte, ByVal cvnum As Integer)

        Wert = val
        CvNumber = cvnum
    End Sub

    Public Sub New(ByVal cvnum As Integer)
        CvNumber = cvnum
    End Sub

    ''' <summary>
    ''' Rebuilds the CV number from the stored address bytes by adding 1. Example: hi 2, lo 0 gives
    ''' 2 * 256 + 0 + 1 = 513.
    ''' </summary>
    Public Sub New(ByVal val As Byte, ByVal AdresHi As Byte, ByVal AdresLO As Byte)
        Wert = val
        CvNumber = AdresHi * 16 * 16 + AdresLO + 1
    End Sub

End Class


''' <summary>
''' In-memory image of one sound file: raw flash bytes, the CV list, sound-name records and the
''' header fields that locate them.
''' </summary>
Public Class DatenHandlingSound
    Public Sound_array_Flash() As Byte
    ''' <summary>
    ''' The CV list. CV_c is a class, so setting Value on an item taken from this list changes the
    ''' stored entry.
    ''' </summary>
    Public Sound_array_E As New List(Of CV_c)
    Public SoundNamen() As SoundNamen_s
    Public Enum SoundKlasssen
        leer = 0
        PfeifeKurz = 1
        PfeifeLang = 2
        Glocke
        Kohlenschaufeln
        Injektor
        Luftpumpe
        Ölbrenner
        Schaffnerpfiff
        Bahnhofsansage
        Kupplung
        Generator
        Horn
        undefiniert = 127
        Siedegeräusch = 128
        Richtungswechsel
        Bremsenquietschen
        ElokThyristoren
        Anfahrpfiff
        Entwässerungssound
        EMotor
        Wagengeräusch
        Schaltwerk
        HilfsSoundsKukuk = 254
        Dampfschlag = &HFF
    End Enum
    ''' <summary>
    ''' One sound-name record; readSoundFile fills only index, soundklasse and name.
    ''' </summary>
    Structure SoundNamen_s
        Dim index As Integer
        Dim laenge As Byte
        Dim name As String
        Dim soundklasse As SoundKlasssen
        'offline
        Dim sampelStartAdr As Integer 'Tabelle Eintrag
        Dim startAdr As Integer 'Tabelle Eintrag
        Dim endAdr As Integer
    End Structure
    Structure Adress16bit
        Dim AdrHi As Byte
        Dim AdrLo As Byte
    End Structure
    ''' <summary>
    ''' Header fields in file order. The four pointers and lengths are stored as 4 big-endian bytes,
    ''' and the two counts as 2 big-endian bytes.
    ''' </summary>
    Friend version() As Byte = {0, 0}
    Friend DecoderID As Byte
    Friend zeigerF As Integer = 0
    Friend lenghtF As Integer = 0
    Friend zeigerE As Integer = 0
    Public AnzahlE As Integer = 0
    Friend verschlüsselung As Byte
    Friend ladecode(3) As Byte
    Friend CRC(3) As Byte
    Friend zeigerSoundNamen As Integer
    Public AnzahlSoundNamen As Integer
    ''' <summary>
    ''' Base number used by storeInArray for function sounds: function n starts its three CVs at 512
    ''' + (n - 1) * 3 + 1.
    ''' </summary>
    Public Const CVoffsetSound As Integer = 512


    ''' <summary>
    ''' Linear search by CV number. The getter returns the first match, or 0 (Nothing as Byte) when
    ''' the number is absent. The setter updates every entry with that number and appends a new CV_c
    ''' only when none matched.
    ''' </summary>
    Default Property CV_Value(ByVal cvNum As Integer) As Byte
        Get
            For Each item In Sound_array_E
                If item.Number = cvNum Then
                    Return item.Value
                End If
            Next
            Return Nothing
        End Get

        Set(ByVal value As Byte)
            Dim gefunden As Boolean = False
            For Each item In Sound_array_E
                If item.Number = cvNum Then
                    item.Value = value
                    gefunden = True
                End If
            Next
            If gefunden = False Then
                Sound_array_E.Add(New CV_c(value, cvNum))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the first CV_c object with that number, or Nothing, so callers can change it in
    ''' place.
    ''' </summary>
    ReadOnly Property getCV(ByVal cvnum) As CV_c
        Get
            For Each item In Sound_array_E
                If item.Number = cvnum Then
                    Return item
                End If
            Next
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' Returns True after a full load and False, with a message box, when the "SP" tag or a pointer
    ''' check fails. CV records are appended to whatever Sound_array_E already holds.
    ''' </summary>
    Public Function readSoundFile(ByVal pfad As String)
        Dim myStream As System.IO.Stream
        Dim myReader As System.IO.BinaryReader
        Dim KennungS As String

        myStream = New IO.FileStream(pfad, IO.FileMode.Open, IO.FileAccess.Read)
        myReader = New IO.BinaryReader(myStream)

        ' The tag is two characters read through the reader's default encoding, so the file has to
        ' start with the ASCII bytes 83, 80.
        KennungS = myReader.ReadChar
        KennungS = KennungS & myReader.ReadChar

        If KennungS <> "SP" Then
            MsgBox("Fehler im File!!", MsgBoxStyle.Critical)
            myReader.Close()
            Return False
        End If

        version(0) = myReader.ReadByte

        version(1) = myReader.ReadByte

        DecoderID = myReader.ReadByte

        ' Builds the big-endian 32-bit pointer one byte at a time. Example: bytes 00 00 01 20 give
        ' 0x120 = 288.
        zeigerF = myReader.ReadByte * 256
        zeigerF = (myReader.ReadByte + zeigerF) * 256
        zeigerF = (myReader.ReadByte + zeigerF) * 256
        zeigerF = myReader.ReadByte + zeigerF

        lenghtF = myReader.ReadByte * 256
        lenghtF = (myReader.ReadByte + lenghtF) * 256
        lenghtF = (myReader.ReadByte + lenghtF) * 256
        lenghtF = myReader.ReadByte + lenghtF

        zeigerE = myReader.ReadByte * 256
        zeigerE = (myReader.ReadByte + zeigerE) * 256
        zeigerE = (myReader.ReadByte + zeigerE) * 256
        zeigerE = myReader.ReadByte + zeigerE

        ' A 2-byte big-endian count. Example: 01 02 gives 258 CV records.
        AnzahlE = myReader.ReadByte * 256
        AnzahlE = AnzahlE + myReader.ReadByte

        verschlüsselung = myReader.ReadByte

        ladecode = myReader.ReadBytes(4)

        CRC = myReader.ReadBytes(4)

        zeigerSoundNamen = myReader.ReadByte * 256
        zeigerSoundNamen = (myReader.ReadByte + zeigerSoundNamen) * 256
        zeigerSoundNamen = (myReader.ReadByte + zeigerSoundNamen) * 256
        zeigerSoundNamen = myReader.ReadByte + zeigerSoundNamen

        AnzahlSoundNamen = myReader.ReadByte * 256
        AnzahlSoundNamen = AnzahlSoundNamen + myReader.ReadByte

        ' Each pointer has to lie within the file, and the length must not be negative. A length
        ' running past the end is clipped just below.
        If zeigerF < 0 OrElse zeigerF > myStream.Length OrElse lenghtF < 0 _
            OrElse zeigerE < 0 OrElse zeigerE > myStream.Length _
            OrElse zeigerSoundNamen < 0 OrElse zeigerSoundNamen > myStream.Length Then
            MsgBox("Fehler im File!!", MsgBoxStyle.Critical)
            myReader.Close()
            Return False
        End If

        ' Example: a 1000-byte file with zeigerF 100 and lenghtF 5000 reads only 900 flash bytes.
        Dim flashLaenge As Integer = CInt(Math.Min(CLng(lenghtF), myStream.Length - zeigerF))

        'Flash Daten einlesen
        myStream.Position = zeigerF

        Dim flashsize As Integer
        flashsize = (flashLaenge / &H10000 + 1) * &H10000

        ReDim Sound_array_Flash(flashsize)
        Sound_array_Flash = myReader.ReadBytes(flashLaenge)

        'CVs einlesen
        myStream.Position = zeigerE

        Dim adrLo As Byte
        Dim adrHi As Byte
        Dim wert As Byte
        Dim item As CV_c

        ' Each CV record is 3 bytes (address high, address low, value). The constructor adds 1, so
        ' bytes 02 00 become CV 513.
        For x = 0 To AnzahlE - 1
            adrHi = myReader.ReadByte
            adrLo = myReader.ReadByte
            wert = myReader.ReadByte
            item = New CV_c(wert, adrHi, adrLo)

            If item.Number = 313 Then
                Sleep(1)
            End If

            Sound_array_E.Add(item)
        Next

        'sound namen auslesen
        myStream.Position = zeigerSoundNamen

        ReDim SoundNamen(AnzahlSoundNamen - 1)
        Dim namelang As Integer = 0
        Dim VzeigerSoundNamen As Integer = 0
        ' Each name record has a 2-byte big-endian index, 4 bytes that are skipped, a length byte
        ' and the name bytes.
        For y = 0 To AnzahlSoundNamen - 1
            SoundNamen(y).index = myReader.ReadByte * 256
            SoundNamen(y).index = myReader.ReadByte + SoundNamen(y).index


            ' The position is saved because the class byte lives elsewhere, in the flash table at
            ' zeigerF + 4 * index. Example: index 3 reads the first byte of the entry at zeigerF +
            ' 12.
            VzeigerSoundNamen = myStream.Position

            myStream.Position = zeigerF + 4 * SoundNamen(y).index
            SoundNamen(y).soundklasse = myReader.ReadByte
            ' Returns to the saved spot and steps over the 4 bytes following the index, which
            ' writeSoundFile fills with zeros.
            myStream.Position = VzeigerSoundNamen + 4
            namelang = myReader.ReadByte
            ' The array has namelang + 1 bytes, so the last one stays zero and ends up in the name
            ' string.
            Dim strData(namelang) As Byte
            For i = 0 To namelang - 1
                strData(i) = myReader.ReadByte
            Next
            SoundNamen(y).name = System.Text.Encoding.Default.GetString(strData)

        Next

        myReader.Close()
        Return True
    End Function


    ''' <summary>
    ''' Writes the header in the same 38-byte layout that readSoundFile parses, then seeks to each
    ''' pointer to write the flash, CV and name blocks. FileMode.Create replaces any existing file.
    ''' </summary>
    Public Sub writeSoundFile(ByVal pfad As String)

        ' Only a zero pointer is replaced, by &H80. AnzahlE always gets the list size, since every
        ' entry of the list is written.
        If zeigerE = 0 Then
            zeigerE = &H80
        End If
        AnzahlE = Sound_array_E.Count

        Dim Stream As System.IO.Stream
        Dim writer As System.IO.BinaryWriter
        Dim tData(1) As Byte
        Dim tDataDec4() As Byte

        Stream = New IO.FileStream(pfad, IO.FileMode.Create, IO.FileAccess.Write)
        writer = New IO.BinaryWriter(Stream)

        'Kennung
        tData = {83, 80}
        ' The bytes 83, 80 are "SP", the tag readSoundFile checks.
        writer.Write(tData)
        writer.Write(version(0))
        writer.Write(version(1))   'Version Soundfile
        writer.Write(DecoderID)    'ID des Dekoders
        ' HEX2DEC4 returns big-endian bytes, so each 32-bit field comes out in the order
        ' readSoundFile reassembles it.
        tDataDec4 = HEX2DEC4(zeigerF)
        writer.Write(tDataDec4)
        tDataDec4 = HEX2DEC4(lenghtF)
        writer.Write(tDataDec4)
        tDataDec4 = HEX2DEC4(zeigerE)
        writer.Write(tDataDec4)
        ' Counts take only the two low bytes, so a value above 65535 loses its upper part.
        tDataDec4 = HEX2DEC4(AnzahlE)
        writer.Write(tDataDec4(2))
        writer.Write(tDataDec4(3))
        writer.Write(verschlüsselung)
        writer.Write(ladecode)
        writer.Write(CRC)
        tDataDec4 = HEX2DEC4(zeigerSoundNamen)
        writer.Write(tDataDec4)
        tDataDec4 = HEX2DEC4(AnzahlSoundNamen)
        writer.Write(tDataDec4(2))
        writer.Write(tDataDec4(3))

        ' Flash Block
        If Not Sound_array_Flash Is Nothing Then
            Stream.Position = zeigerF
            writer.Write(Sound_array_Flash)
        End If

        ' EEPROM Block
        If Not Sound_array_E Is Nothing Then
            Stream.Position = zeigerE
            ' Each CV goes out as AdrHi, AdrLo and Value, the 3-byte record that readSoundFile
            ' turns back into the same CV number.
            For Each item In Sound_array_E
                writer.Write(item.AdrHi)
                writer.Write(item.AdrLo)
                writer.Write(item.Value)

                If item.Number = 513 Then
                    Sleep(1)
                End If
            Next
        End If

        ' SoundNamen Block
        If Not SoundNamen Is Nothing Then
            Stream.Position = zeigerSoundNamen
            Dim laenge As Byte
            Dim arrNamen As Byte()
            Dim y As Byte
            ' The loop runs over AnzahlSoundNamen, not over the array length, so both have to
            ' agree.
            For x = 0 To AnzahlSoundNamen - 1
                tDataDec4 = HEX2DEC4(SoundNamen(x).index)
                writer.Write(tDataDec4(2))
                writer.Write(tDataDec4(3))
                y = 0
                ' Four zero bytes fill the gap that readSoundFile skips after the index. The class
                ' byte is not written here; it travels inside Sound_array_Flash.
                writer.Write(y)
                writer.Write(y)
                writer.Write(y)
                writer.Write(y)
                ' Convert.ToByte throws for names over 255 bytes. Both the length byte and the
                ' bytes written leave out the last byte, which matches the trailing zero added on
                ' reading.
                arrNamen = StrToByteArray(SoundNamen(x).name)
                laenge = Convert.ToByte(arrNamen.Length) - 1
                writer.Write(laenge)
                writer.Write(arrNamen, 0, arrNamen.Length - 1)
            Next
        End If

        writer.Close()

    End Sub

    Private Function StrToByteArray(ByVal str As String) As Byte()
        Return System.Text.Encoding.Default.GetBytes(str)
    End Function

    ''' <summary>
    ''' Returns a new array in reverse order; an empty input gives an empty result.
    ''' </summary>
    Private Function reverse(ByVal data() As Byte) As Byte()
        Dim reversed(data.Length - 1) As Byte
        Dim p As Integer = data.Length - 1
        For i = 0 To data.Length - 1 Step 1
            reversed(i) = data(p)
            p = p - 1
        Next

        Return reversed
    End Function

    ''' <summary>
    ''' Splits an Integer into 4 bytes, lowest first, then reverses them to big-endian. Example:
    ''' 0x12345 gives 00 01 23 45, and -1 gives FF FF FF FF.
    ''' </summary>
    Private Function HEX2DEC4(ByVal int As Integer) As Byte()
        Dim result(3) As Byte
        result(0) = 0
        result(1) = 0
        result(2) = 0
        result(3) = 0
        Dim mask As Integer = 255
        result(0) = mask And int
        int = int >> 8
        result(1) = mask And int
        int = int >> 8
        result(2) = mask And int
        int = int >> 8
        result(3) = mask And int
        int = int >> 8

        Return reverse(result)

    End Function

    ''' <summary>
    ''' Builds bytes from division and remainder. The top byte always stays 0. Example: 70000 gives
    ''' 1, 17 and 112, so the output is 00 01 11 70.
    ''' </summary>
    Private Function HEX2DEC4_(ByVal int As Integer) As Byte()
        Dim result(3) As Byte
        result(0) = 0
        result(1) = 0
        result(2) = 0
        result(3) = 0

        result(2) = Math.Floor(int / 65536)
        result(1) = Math.Floor((int Mod 65536) / 256)
        result(0) = Math.Floor(int Mod 256)

        Return reverse(result)
    End Function


    ''' <summary>
    ''' Works through the hex text of the number, two digits at a time, starting from the right.
    ''' </summary>
    Private Function HEX2DEC4_meins(ByVal int As Integer) As Byte()
        Dim tmp As String
        Dim result(3) As Byte
        result(0) = 0
        result(1) = 0
        result(2) = 0
        result(3) = 0

        tmp = Hex(int)
        ' An odd digit count gets a leading space so that every Substring takes two characters;
        ' the space is removed again before the conversion. Example: 0x123 becomes " 123", giving
        ' 0x23 and then 0x01.
        If tmp.Length Mod 2 <> 0 Then
            tmp = " " & tmp
        End If

        Dim i As Integer = 0
        Dim x As Integer = 0
        Do While i < tmp.Length
            Dim a = tmp.Length - 2 - i
            Dim mom As String = "&H" & (tmp.Substring(a, 2))
            mom = Replace(mom, " ", "", 1)
            result(x) = CByte(mom)
            i = i + 2
            x = x + 1
        Loop

        Return reverse(result)
    End Function

    ''' <summary>
    ''' Keeps only the low 16 bits. Example: 0x1234 gives AdrHi 0x12 and AdrLo 0x34.
    ''' </summary>
    Private Function HEX2DEC_2(ByVal int As Integer) As Adress16bit
        Dim result As Adress16bit
        Dim mask As Integer = 255
        result.AdrLo = mask And int
        int = int >> 8
        result.AdrHi = mask And int
        int = int >> 8

        Return result

    End Function

    ''' <summary>
    ''' Returns the name of the first record with that index, with isEmpty False. Otherwise isEmpty
    ''' is True and a placeholder text comes back. SoundNamen has to be filled first.
    ''' </summary>
    Function getname(ByVal index As Integer, ByRef isEmpty As Boolean) As String
        For Each item In SoundNamen
            If item.index = index Then
                isEmpty = False
                Return item.name
            End If
        Next
        isEmpty = True
        Return ">Kein Sound zugewiesen<"
    End Function

    ''' <summary>
    ''' Copies the three sound CV values of each non-empty function entry into existing CVs. Numbers
    ''' missing from the list are not added, unlike with the default property.
    ''' </summary>
    Sub storeInArray(ByVal funcsounds As FunctionSoundInterface())
        For Each item In funcsounds
            If item.isEmpty = False Then
                Dim funcNum As Integer = item.FunctionNum
                Dim StartAdr As Integer
                ' Function 0 uses the fixed base &H239 = 569, so it writes CVs 570 to 572.
                ' Function 2 has base 512 + 3 = 515 and writes CVs 516 to 518.
                If funcNum = 0 Then
                    StartAdr = &H239
                Else
                    StartAdr = CVoffsetSound + (funcNum - 1) * 3
                End If

                Dim CvStart As Integer = StartAdr + 1

                For Each cv In Sound_array_E
                    If cv.Number = CvStart Then
                        cv.Value = item.soundCV1
                    End If
                    If cv.Number = CvStart + 1 Then
                        cv.Value = item.soundCV2
                    End If
                    If cv.Number = CvStart + 2 Then
                        cv.Value = item.soundCV3
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Writes every CV tagged with setname as a UTF-16, indented XML file, in the element and
    ''' attribute layout that ReadCVsetfromFile parses.
    ''' </summary>
    Sub WriteCVsetToFile(ByVal setname As CV_c.CVsets, ByVal pfad As String)

        Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
        Dim xmlt As New System.Xml.XmlTextWriter(pfad, encoding)

        With xmlt
            .Formatting = Xml.Formatting.Indented
            .Indentation = 4

            .WriteStartDocument()
            .WriteStartElement("CVSet")
            .WriteAttributeString("Name", setname.ToString)

            Dim item As CV_c
            For Each item In Sound_array_E
                ' Only the first slot matching the set is written, because of Exit For, so each CV
                ' appears at most once.
                For i = 0 To item.CvSet.Length - 1

                    If item.CvSet(i).cvset = setname Then
                        .WriteStartElement("CV")
                        .WriteAttributeString("Number", item.Number)
                        .WriteAttributeString("Maske", item.CvSet(i).cvmask)
                        .WriteAttributeString("Wert", item.Value)
                        .WriteStartElement("D")
                        .WriteString(item.CvSet(i).erklaerungD)
                        .WriteEndElement()
                        .WriteStartElement("E")
                        .WriteString(item.CvSet(i).erklaerungE)
                        .WriteEndElement()
                        .WriteEndElement()
                        Exit For

                    End If
                Next

            Next

            .WriteEndElement()
            .Close()

        End With


    End Sub

    ''' <summary>
    ''' Rebuilds set slots from an XML file. The CVSet element with its Name attribute has to come
    ''' before any CV element, and E has to follow D, because the slot is only stored when E is
    ''' read.
    ''' </summary>
    Sub ReadCVsetfromFile(ByVal pfad As String, Optional ByVal override As Boolean = True)
        Dim reader As New System.Xml.XmlTextReader(pfad)
        ' With no resolver, external resources referenced by the XML are not loaded.
        reader.XmlResolver = Nothing
        Dim num As Integer
        Dim item As CV_c.cv_s
        Dim tmpCVsets As String
        Dim tmpName As String
        Dim wert As Byte
        Dim countnewCVs As Integer
        Dim i As Integer
        With reader
            Do While reader.Read
                Select Case .NodeType
                    Case Xml.XmlNodeType.Element
                        tmpName = .Name
                        Select Case tmpName
                            Case "CVSet"
                                ' Takes the first attribute of CVSet as the set name.
                                reader.MoveToNextAttribute()
                                tmpCVsets = reader.Value
                            Case "CV"
                                ' Every CV gets the set named by the last CVSet element. A name
                                ' that is not a CVsets member makes Enum.Parse throw.
                                item.cvset = [Enum].Parse(GetType(CV_c.CVsets), tmpCVsets)
                                item.cvmask = 0
                                item.erklaerungD = ""
                                item.erklaerungE = ""
                                If .AttributeCount > 0 Then
                                    Do While reader.MoveToNextAttribute()
                                        Select Case reader.Name
                                            Case "Number"
                                                ' Attribute text is converted implicitly, so a
                                                ' non-numeric Number, Maske or Wert throws. A
                                                ' missing Number or Wert keeps the value from the
                                                ' previous CV.
                                                num = reader.Value
                                            Case "Maske"
                                                item.cvmask = reader.Value
                                            Case "Wert"
                                                wert = reader.Value
                                        End Select
                                    Loop
                                End If
                            Case "D"
                                item.erklaerungD = reader.ReadString()
                            Case "E"
                                item.erklaerungE = reader.ReadString()
                                ' CV num takes the value and keeps its other slots; a CV not in the
                                ' list is appended.
                                Me(num) = wert
                                ' Me(num) has just ensured that CV num exists, so the index is
                                ' valid; with duplicate numbers the first entry is used.
                                Dim pos As Integer = Sound_array_E.IndexOf(getCV(num))

                                ' The item lands in the first free slot.
                                For i = 0 To Sound_array_E(pos).CvSet.Length - 1
                                    ' The same set is not checked for, so reading a file twice
                                    ' gives a CV two slots for that set. A CV with all eight slots
                                    ' used does not keep the item.
                                    If Sound_array_E(pos).CvSet(i).cvset = CV_c.CVsets.non Then
                                        Sound_array_E(pos).CvSet(i) = item
                                        Exit For
                                    End If
                                Next

                                countnewCVs = countnewCVs + 1
                        End Select
                    Case Xml.XmlNodeType.Attribute
                    Case Xml.XmlNodeType.Text
                    Case Xml.XmlNodeType.CDATA
                    Case Xml.XmlNodeType.EntityReference
                    Case Xml.XmlNodeType.Entity
                    Case Xml.XmlNodeType.ProcessingInstruction
                    Case Xml.XmlNodeType.Comment
                    Case Else

                End Select

            Loop

            .Close()
        End With

    End Sub

    ''' <summary>
    ''' Reads a 24-bit address stored low byte first.
    ''' </summary>
    Private Function ReadAdressLHU(ByRef br As System.IO.BinaryReader) As Integer

        Dim Low As Byte
        Dim hight As Byte
        Dim upper As Byte
        Dim adressorginal As Integer

        Low = br.ReadByte
        hight = br.ReadByte
        upper = br.ReadByte

        adressorginal = CalcAdressUHL(upper, hight, Low)
        Return adressorginal

    End Function

    Private Function ReadAdressUHL(ByRef br As System.IO.BinaryReader) As Integer

        Dim Low As Byte
        Dim hight As Byte
        Dim upper As Byte
        Dim adressorginal As Integer

        upper = br.ReadByte
        hight = br.ReadByte
        Low = br.ReadByte

        adressorginal = CalcAdressUHL(upper, hight, Low)
        Return adressorginal

    End Function

    ''' <summary>
    ''' Combines three bytes, upper first. Example: upper 1, high 2, low 3 gives 65536 + 512 + 3 =
    ''' 66051.
    ''' </summary>
    Private Function CalcAdressUHL(ByVal Upper As Byte, ByVal hight As Byte, ByVal Low As Byte) As Integer

        Dim AdrOriginal As Integer = 0

        AdrOriginal = Upper * 256 * 256 + hight * 256 + Low

        Return AdrOriginal

    End Function

End Class
