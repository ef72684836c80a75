Imports LorroLia

''' <summary>
''' Klasse zu erstellen eines MX1 geräte für Schnittstellen operationen
''' Diese Klasse dient Als Vorabe für MX1 geräte 
''' Sie MX1 und MX1000 unterscheiden sich in einzelen punkten
''' somit wird hier in eine Basis Klasse gehandelt und bei abweichung 
''' eine Klasse über die Law und Performance anforderungen abgehandelt
''' </summary>
''' <remarks></remarks>
Partial Public Class MX1_c
    Inherits MeltaLia.Basis_alt_c
    Private HSEC_Type As String = ""
    ''' <summary>
    ''' Erstellen eines neuens Geraätes 
    ''' </summary>
    ''' <param name="gewünschterTyp">Welchen Typ meine Ich MX1 /DM1 </param>
    ''' <remarks>Defaultwert 0 =Unterscheidine anhand der HSEC</remarks>
    Public Sub New(Optional ByVal gewünschterTyp As Device_c.DeviceType = DeviceType.NON)
        MyBase.New(gewünschterTyp)
    End Sub
    ''' <summary>
    ''' erstellen d´eines neuens Geräts mit forciertem Handshake Und Portname
    ''' An den Base basis_alt Konstruktor
    ''' </summary>
    ''' <param name="forcePort">A string Like 'COM1, COM2, ....'</param>
    ''' <param name="forceHandshake">Programm Will connect on the given port and use handshake: RtsXon 
    '''Done to be able to connect to the MX1 Brick which has, driven by a stupid RS232 HW design, a default
    '''connection setting, which does Not provide handshake, and cannot be disabled.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal forcePort As String, ByVal forceHandshake As IO.Ports.Handshake)
        MyBase.New(forcePort, forceHandshake)
    End Sub
    ''' <summary>
    ''' Öffnen eines definieten Pors
    ''' </summary>
    ''' <remarks>MX1 sperrt immer den COM Port</remarks>
    Public Overloads Overrides Function Reanimieren() As Boolean
        'Defaultconnection parameters are:
        '9600 Baud 8 Databits 1 Startbit 1 Stopbit NoParity
        Dim comPortName As String = _reanimierenComPort
        ClosePort()

        comPort = New IO.Ports.SerialPort
        ' With DataRecive_Handler off and StillAliveTimer stopped, incoming bytes are left for the
        ' readExisting polling below.
        DataRecive_Handler = False
        MyBase.StillAliveTimer.Enabled = False

        If isOpen Then
            ClosePort()
        End If
        PortName = comPortName
        ' Uses 38400 baud, not the 9600 default noted above.
        BaudRate = 38400
        Dim x As Integer

        Dim BootMeG As String = ""
        Dim BootMeGStr As String = ""
        x = 0

        OpenPort()
        Log_c.writeALog("Status: MX1 suche begonnen")
        ' Polls up to 1000 times, sleeping at least 1 ms each time, until the unit sends anything.
        Do Until x = 1000
            x = x + 1

            Threading.Thread.Sleep(1)
            BootMeG = readExisting()
            If BootMeG <> "" Then
                ' After the first bytes arrive, waits one second and appends the rest so the whole
                ' boot message is read.
                Threading.Thread.Sleep(1000)
                BootMeG = BootMeG + readExisting()

                BootMeGStr = BootMeG

                Exit Do
            End If
        Loop
        If BootMeGStr = "" Then

            Log_c.writeALog("MX1 keine Boot Msg")
            Log_c.writeProtokoll("NO Boot Msg")
            Return False
        Else


            ' Fixed byte sequence. The unit is expected to answer with text containing
            ' "DDownload".
            Dim DoDLMsg As Byte() = {97, 115, 100, &HD, &HA, &HD, 68, 111, 119, 110, _
                108, 111, 97, 100, &HD, &H0}
            writeData(DoDLMsg, 0, DoDLMsg.Length - 1)

            x = 0
            ' Polls up to 100 times, sleeping at least 10 ms each time, before giving up.
            Do Until x = 100
                Threading.Thread.Sleep(10)
                BootMeG = BootMeG + readExisting()
                x = x + 1
                ' The reads are joined, so "DDownload" may arrive over several of them.
                If BootMeG Like "*DDownload*" Then
                    Exit Do
                End If
                If x = 100 Then
                    Log_c.writeProtokoll("MX1 Hat_nicht_geandwortet")
                    Log_c.writeALog("MX1 Hat_nicht_geandwortet")
                    Return False
                End If
            Loop

            Log_c.writeProtokoll("MX1 Updateläuft")
            ' While State is Reanimiere_basisgerät, UpdateDatenBereitstellen skips its check that
            ' the file matches myTyp.
            Me.State = Basis_alt_c.Status_e.Reanimiere_basisgerät
            Me.sende_update_streamMX1(Nothing)

            Return True
        End If

    End Function

    ''' <summary>
    ''' Loads _updateFile into UpdateArray, then sends it and returns True. A file that can't be
    ''' loaded sends nothing and returns False.
    ''' </summary>
    Public Overloads Overrides Function Update() As Boolean

        If Not UpdateDatenBereitstellen(_updateFile) Then Return False
        sende_update_streamMX1(Nothing)
        Return True

    End Function

    Public Overloads Overrides Function UpdateDatenBereitstellen(ByVal FW_file As String)
        Dim AddrBits As Integer
        Dim tempFW_Dir As String = ""
        clearFWtemp()

        DataRecive_Handler = False
        ' Rows start at index 1, so row 0 stays all zero but is still copied into UpdateArray.
        UpdateArrayZeilenAnzahl = 0
        Dim inputStreamReader As IO.StreamReader = Nothing
        Try
            'Bildrn der Datein struktur
            Dim tempUpdateArray(30000, 20) As Byte 'Size= 30001*21 BYTE


            Dim File_zeile As String

            Dim File_path As String
            Dim Hexfile As String
            Dim FileNummer As String
            Dim FW_Typ As String
            Dim Readline As String

            Dim FW_Pfad As String = ""
            tempFW_Dir = ""
            If FW_file = "non" Then ''Update aufruf ohne Dateiangabe immer für aktious FW der Klasse
                'Nicht implementiert
                Log_c.writeALog("Diese Methode wurde nicht Iplementiert")
                Log_c.writeALog("Es muss immer ein File Angegeben Werden")

            ElseIf FW_file Like "?:\*" Then
                FW_Pfad = FW_file
                FW_file = System.IO.Path.GetFileName(FW_file)

                tempFW_Dir = FileHandling.FWDir
                tempFW_Dir = tempFW_Dir & "\FWtemp\"
            Else

                FW_Pfad = FileHandling.FWDir & "\" & FW_file
                tempFW_Dir = FileHandling.FWDir
                tempFW_Dir = tempFW_Dir & "\FWtemp\"
            End If


            Dim DeviceTypeFURFW As Device_c.DeviceType
            ' Characters 7-8 of the file name select the type: "2K" means MX1_2000, and anything
            ' else means MX1EC.
            FW_Typ = Mid(FW_file, 7, 2)
            If FW_Typ = "2K" Then
                DeviceTypeFURFW = Device_c.DeviceType.MX1_2000
            Else
                DeviceTypeFURFW = Device_c.DeviceType.MX1EC
            End If
            ' Outside the revival path, a file for another device type is refused. During revival
            ' any file is accepted.
            If Me.State <> Basis_alt_c.Status_e.Reanimiere_basisgerät AndAlso Me.myTyp <> DeviceTypeFURFW Then

                MsgBox("Bitte das richtige file zum gerät wählen")
                Return False
            End If
            clearFWtemp()


            FileHandling.ExtractZipFile(FW_Pfad, tempFW_Dir)

            File_path = tempFW_Dir
            ' Only the first .hex file found in the archive is read.
            File_zeile = Dir(File_path & "\*.hex")
            Hexfile = File_path & "\" & File_zeile


            inputStreamReader = New System.IO.StreamReader(Hexfile)
            Do
                UpdateArrayZeilenAnzahl += 1

                Readline = inputStreamReader.ReadLine
                ' ReadLine returns Nothing at the end of the file, so a file without an end record
                ' throws here and the Catch returns False.
                If Not Readline.StartsWith(":") Then
                    MsgBox("file tot")
                    inputStreamReader.Close()
                    Return False
                End If

                If Readline = ":00000001FF" Then Exit Do ''';Check line End_of_File(EOF) record

                FileNummer = Mid(Readline, 8, 2)
                If FileNummer = "01" Then Exit Do '' Check line End_of_File(EOF) record
                If FileNummer = "04" Then
                    'Wichtig die seite der Aziten der seiten addresse ist am anfang der daten in der object file
                    'Das die addresse immer auf einen bestimten punkt zeigt _
                    'wird Also für alle aktionen als seiten head benötigt in dieser section
                    AddrBits = Val("&h" & Mid(Readline, 10, 4))
                    ' An 04 record fills no row, so the next data line reuses this index.
                    UpdateArrayZeilenAnzahl -= 1
                ElseIf FileNummer <> "00" Then
                    ' Other records, such as the start addresses 03 and 05, fill no row either.
                    UpdateArrayZeilenAnzahl -= 1
                Else
                    Basisgerät_berechne_daten_zeile(Readline, AddrBits, UpdateArrayZeilenAnzahl, tempUpdateArray)
                End If
            Loop Until Readline Is Nothing
            ' The counter also counted the end record, so it equals the number of data lines plus
            ' one. Example: one 04 line, three data lines and the end record give 4, so rows 0-3
            ' are copied and row 0 is all zero.
            ReDim UpdateArray(UpdateArrayZeilenAnzahl - 1, 20)
            ' Array.Copy walks both arrays in row order, and both have 21 columns, so the first
            ' count*21 bytes are exactly those rows.
            Array.Copy(tempUpdateArray, UpdateArray, UpdateArrayZeilenAnzahl * 21)
            inputStreamReader.Close()
            Log_c.writeProtokoll(FW_Pfad)
            Return True
        Catch ex As Exception
            MsgBox("Fehler ist aufgetreten genaueres im Schnittstellenprotokoll")
            Log_c.writeALog(ex.ToString)
            If inputStreamReader IsNot Nothing Then inputStreamReader.Close()
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Turns one HEX data line into a 21-byte record at row Zeilen_Anzahl: 0x21, three address
    ''' bytes, 16 data bytes and a sum byte. Characters 4-5 and 6-7 are the high and low address
    ''' bytes.
    ''' </summary>
    Private Sub Basisgerät_berechne_daten_zeile(ByVal line As String, _
                                            ByVal intextendPage As Integer, _
                                            ByVal Zeilen_Anzahl As Integer, _
                                            ByRef Basisgerät_Zeilen_array(,) As Byte)

        Dim addrBit As Integer
        Dim AddrLo As Double
        Dim AddrHiHex As String

        '---------------------------------------------------------------------------------------------------------------
        Dim AddrHi As Double

        Dim AddrHiHexLänge As String

        Dim Db0 As String
        Dim Db1 As String
        Dim Db2 As String
        Dim Db3 As String
        Dim Db4 As String
        Dim Db5 As String
        Dim Db6 As String
        Dim Db7 As String
        Dim Db8 As String
        Dim Db9 As String
        Dim Db10 As String
        Dim Db11 As String
        Dim Db12 As String
        Dim Db13 As String
        Dim Db14 As String
        Dim Db15 As String

        Dim Byte0 As Short
        Dim Byte1 As Short
        Dim Byte2 As Short
        Dim Byte3 As Short
        Dim Byte4 As Short
        Dim Byte5 As Short
        Dim Byte6 As Short
        Dim Byte7 As Short
        Dim Byte8 As Short
        Dim Byte9 As Short
        Dim Byte10 As Short
        Dim Byte11 As Short
        Dim Byte12 As Short
        Dim Byte13 As Short
        Dim Byte14 As Short
        Dim Byte15 As Short

        Dim SumByte As Short
        Dim Trimm_Byte As String

        Dim Länge_Byte As Short
        Dim AddrLoHex As String


        AddrLoHex = Mid(line, 6, 2)
        AddrHiHex = Mid(line, 4, 2)
        AddrHi = Val("&h" & AddrHiHex)
        AddrLo = Val("&h" & AddrLoHex)

        ' Splits the full address (upper word * 0x10000 + line address) into bits 15 and up, bits
        ' 8-14 and bits 0-7. Example: upper word 1 and line address 0x8010 give addrBit 3,
        ' AddrHi 0x00 and AddrLo 0x10.
        If AddrHi > &H7F Then
            addrBit = 1 + (intextendPage * &H2) 'hier müsste man noch die datenseiten addresse reigeben und gegebenfalls erhöt oder erniedrigen

            AddrHi = AddrHi - &H80 'Start adrress wird um niedertsen bit bereinigt sag ich mal  muss mal mit addr ende abgelichen werden
            AddrHiHex = Hex(AddrHi)

            AddrHiHexLänge = Len(AddrHiHex)
            Select Case AddrHiHexLänge
                Case 0
                    AddrHiHex = "00"
                Case 1
                    AddrHiHex = 0 & Mid(AddrHiHex, 1, 1)
                Case 2
                    AddrHiHex = Mid(AddrHiHex, 1, 2)
            End Select
        Else
            addrBit = 0 + (intextendPage * &H2)
        End If

        ' Reads 16 data bytes from characters 10 to 41. A record with fewer (length field in
        ' characters 2-3) is filled up with FF, the value of unwritten flash, in place of its
        ' checksum and the missing bytes.
        Länge_Byte = Val("&h" & Mid(line, 2, 2))
        If Länge_Byte < 16 Then line = Mid(line, 1, 9 + 2 * Länge_Byte) & StrDup(32 - 2 * Länge_Byte, "F")
        Db0 = Mid(line, 10, 2)
        Db1 = Mid(line, 12, 2)
        Db2 = Mid(line, 14, 2)
        Db3 = Mid(line, 16, 2)
        Db4 = Mid(line, 18, 2)
        Db5 = Mid(line, 20, 2)
        Db6 = Mid(line, 22, 2)
        Db7 = Mid(line, 24, 2)
        Db8 = Mid(line, 26, 2)
        Db9 = Mid(line, 28, 2)
        Db10 = Mid(line, 30, 2)
        Db11 = Mid(line, 32, 2)
        Db12 = Mid(line, 34, 2)
        Db13 = Mid(line, 36, 2)
        Db14 = Mid(line, 38, 2)
        Db15 = Mid(line, 40, 2)

        Byte0 = Val("&H" & Db0)
        Byte1 = Val("&H" & Db1)
        Byte2 = Val("&H" & Db2)
        Byte3 = Val("&H" & Db3)
        Byte4 = Val("&H" & Db4)
        Byte5 = Val("&H" & Db5)
        Byte6 = Val("&H" & Db6)
        Byte7 = Val("&H" & Db7)
        Byte8 = Val("&H" & Db8)
        Byte9 = Val("&H" & Db9)
        Byte10 = Val("&H" & Db10)
        Byte11 = Val("&H" & Db11)
        Byte12 = Val("&H" & Db12)
        Byte13 = Val("&H" & Db13)
        Byte14 = Val("&H" & Db14)
        Byte15 = Val("&H" & Db15)

        ' Plain sum of record bytes 1 to 19. Record byte 0 is not included, and this is not the
        ' HEX line's own checksum.
        SumByte = Byte0 + Byte1 + Byte2 + Byte3 + Byte4 + Byte5 + Byte6 + Byte7 + Byte8 + Byte9 + Byte10 + Byte11 + Byte12 + Byte13 + Byte14 + Byte15 + addrBit + AddrLo + AddrHi

        Trimm_Byte = Hex(SumByte)

        Länge_Byte = Len(Trimm_Byte)
        ' Keeping only the last two hex digits takes the sum modulo 256. Example: 0x1A3 becomes
        ' "A3", which is 163.
        Select Case Länge_Byte
            Case 0
                Trimm_Byte = "00"
            Case 1
                Trimm_Byte = 0 & Mid(Trimm_Byte, 1, 1)
            Case 2
                Trimm_Byte = Mid(Trimm_Byte, 1, 2)
            Case 3
                Trimm_Byte = Mid(Trimm_Byte, 2, 2)
            Case 4
                Trimm_Byte = Mid(Trimm_Byte, 3, 2)
        End Select
        SumByte = Val("&H" & Trimm_Byte)
        '------------------------------------------------base freigabe------------------------------------------------------------------
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 0) = &H21
        ' Stored as a Byte, so addrBit must stay at most 255, which allows an upper word of at
        ' most 127. Larger words throw OverflowException, and the caller's Catch reports the file
        ' as failed.
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 1) = addrBit ':: Sprungmarken abgehandelt  
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 2) = AddrHi
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 3) = AddrLo
        '------------------------------------------------veränderliche Datensektion für höhere files----------------------------------------------------------------
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 4) = Byte0
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 5) = Byte1
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 6) = Byte2
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 7) = Byte3
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 8) = Byte4
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 9) = Byte5
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 10) = Byte6
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 11) = Byte7
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 12) = Byte8
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 13) = Byte9
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 14) = Byte10
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 15) = Byte11
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 16) = Byte12
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 17) = Byte13
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 18) = Byte14
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 19) = Byte15
        Basisgerät_Zeilen_array(Zeilen_Anzahl, 20) = SumByte  'Checksum               
    End Sub
End Class
