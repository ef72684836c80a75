' Drives a serial decoder programming device through one COM port: it finds the device, wakes a
' connected decoder with preamble bytes, identifies it by a start byte, and then streams a
' firmware image from a software file or writes sound flash pages and CV values. Each exchange is
' a send followed by one answer byte, which Wait_Ack stores in inbyte and bufferinbin splits into
' the bits array. Callers test RXflag and bits right after each wait, so the send-then-wait order
' must be kept. Open_SW_File, GetSWColl and DatenLaden parse software files through VB file number
' 1 and Read_Value, and typ_coll carries the candidate start bytes to the search loops. connect
' leaves the found port open, and sucheGeräte sets EE_Größe and AktDecoderID for the later CV and
' update calls.
Imports System.Drawing
Imports LorroLia

Public Class Decup_c
    Inherits Basis_alt_c
    ''' <summary>
    ''' Device kind found by connect; it is compared with myTyp to decide whether connect succeeded.
    ''' </summary>
    Private DecoderUpdateG As DeviceType
    ''' <summary>
    ''' Number of EEPROM cells that read_all_CV reads. sucheGeräte or DecoderSoundVorbereiten_ set
    ''' it from the decoder's start byte to 256, 512 or 1024.
    ''' </summary>
    Private EE_Größe As Integer
    ''' <summary>
    ''' Timeout clock for Wait_Ack. Its Elapsed handler timer_tick sets timerflag on a timer thread
    ''' while Wait_Ack polls the port.
    ''' </summary>
    Private WithEvents Timer As New Timers.Timer
    ''' <summary>
    ''' Set by Wait_Ack when a byte arrived before the timeout; callers test it right after each
    ''' wait to tell an answer from a timeout.
    ''' </summary>
    Private RXflag As Boolean
    ''' <summary>
    ''' Last answer byte read by Wait_Ack. Read_EE compares it with &amp;H1C, and bufferinbin splits
    ''' it into bits.
    ''' </summary>
    Private inbyte As Byte
    Public timerflag As Boolean
    ''' <summary>
    ''' Start byte of the decoder found by sucheGeräte; Open_SW_File uses it to pick the version
    ''' string from the matching record.
    ''' </summary>
    Private AktDecoderID As Integer = 0
    ''' <summary>
    ''' Product names indexed by product ID, filled by connect. DatenLaden treats an empty entry as
    ''' an unknown product in its messages.
    ''' </summary>
    Private dekoder(256) As String
    Public IniFile As InifileFormat
    ''' <summary>
    ''' Cancel request polled by the long transfer loops; each loop clears it when it acts on it.
    ''' </summary>
    Friend abbruch As Boolean = False
    Private infile As String
    Private debugflag As Boolean
    Private trys As Int16
    Private X As Int16 = 0

    Private Initdatei As String
    Private Debugdatei As String
    Private Userdir As String
    Private DecSoftdir As String
    Private Sprachdatei As String

    Private startbyte As Byte
    ''' <summary>
    ''' Ordered, 1-based Collection of candidate start bytes. Open_SW_File appends to it and
    ''' sucheGeräte refills it from the database; the search loops send its entries in this order.
    ''' </summary>
    Private typ_coll As New Collection
    Private timercnt As Int16
    ''' <summary>
    ''' After bufferinbin, bits(0) is the least significant bit of inbyte. An answer is accepted
    ''' when bit 0 is clear, bit 3 is set and bit 6 is clear.
    ''' </summary>
    Private bits(7) As Boolean
    Private stringtemp As String
    Private portda As Boolean
    Private buffer As String
    Private data As Byte
    Private filelaenge As Integer
    Private filepos As Integer
    Private errorcounter As Int16
    Private ack As Int16
    Private timercntin As Int16
    Private temp1 As Int16
    Private bytecount As Integer
    Private Crcbyte As Byte
    Private datenbeginn As Integer
    Private datenlaenge As Integer
    Private dekodername As String
    Private datenende As Integer
    Private dekoderart As Int16
    Private inbuffer
    Private ackda As Boolean
    Private outbuffer
    Private outbyte(100) As Byte
    Private sendin As Byte
    Private response As Int16
    Private flagzurück As Boolean
    Private bytecount2 As Int16
    Private out1byte(0) As Byte
    ''' <summary>
    ''' Frame buffers for firmware blocks: one counter byte, 32 or 64 data bytes, and one XOR check
    ''' byte.
    ''' </summary>
    Private out34byte(33) As Byte
    Private out66byte(65) As Byte
    Private out64byte(63) As Byte
    Private out256byte(255) As Byte
    Private msg As String
    Private Decup1 As String
    Private Rueckmeldung_Soll As String
    Private Rueckmeldung_Ist As String
    ''' <summary>
    ''' Message texts indexed by string ID, filled from the language file and completed with English
    ''' defaults by Sprache_Einlesen.
    ''' </summary>
    Public Strings(100) As String
    Friend Newest_File As String

    ''' <summary>
    ''' When True, as set by Reanimieren, DatenLaden takes the start byte from myTyp and ignores the
    ''' content of the decoder's answers.
    ''' </summary>
    Private BlindProgramieren As Boolean = False
    ''' <summary>
    ''' Record that read_inits reads in binary form from the init file.
    ''' </summary>
    Public Structure InifileFormat
        Dim LastVerz As String
    End Structure
    ''' <summary>
    ''' Result of Read_Value: the text before a delimiter and the delimiter that ended it.
    ''' </summary>
    Public Structure Ret_String
        Dim [String] As String
        Dim [End] As String
    End Structure
    ''' <summary>
    ''' Passes the requested type to the base class, then parses a fixed software file from the
    ''' firmware directory so that typ_coll and infile are filled before any search.
    ''' </summary>
    Public Sub New(gewünschterTyp As DeviceType)
        MyBase.New(gewünschterTyp)
        Log_c.writeALog("Decup_c new()")

        Me.UpdateDatenBereitstellen(DataPool_c.getFWDir & "\DS100403.zsu")
    End Sub

    ''' <summary>
    ''' Probes every serial port twice: first with a text command that expects "OK" plus CR, then,
    ''' if nothing answered, with an RTS pulse after which any received byte counts as a found
    ''' device. The port of a hit stays open because Exit For skips the ClosePort calls. Returns
    ''' True only when the kind found equals myTyp; both outcomes raise RaiseBasisGefunden with
    ''' True.
    ''' </summary>
    Public Overrides Function connect() As Boolean
        Log_c.writeALog("Start Decup Suche Function:connect File:Decup_c.vb")
        ClosePort()
        ' Fills dekoder by product ID so later messages can name the product a software file
        ' belongs to.
        For Each typ As LorroLia.ZIMOSWDBDataSet.ProduktTypRow In LorroLia.DBManager.GetInstance.getProduktIDs(4)
            dekoder(typ.ID) = typ.ProduktName
        Next
        ClosePort()
        State = Status_e.DecoderSW_Update
        ' The port runs at 38400 baud with two stop bits and no handshake, and RTS and DTR start
        ' low. The stop bits are set again after each PortName change and after Open.
        BaudRate = 38400
        Handshake = IO.Ports.Handshake.None
        comPort.StopBits = IO.Ports.StopBits.Two

        comPort.RtsEnable = False
        comPort.DtrEnable = False

        Dim txstring, portstring, tempstring, sollstring As String
        txstring = "DECUP_EIN" & Chr(13)
        sollstring = "OK" & Chr(13)
        tempstring = ""
        Log_c.writeALog("Nach ZL suchen")
        For Each portstring In IO.Ports.SerialPort.GetPortNames
            Try
                PortName = portstring
                Log_c.writeALog(portstring.ToString)

                comPort.StopBits = IO.Ports.StopBits.Two

                comPort.Open()
                If Me.isOpen Then
                    Log_c.writeALog("Port is open!")
                    comPort.StopBits = IO.Ports.StopBits.Two
                    tempstring = ""
                    Log_c.writeALog("Sende Decup1")
                    writeData(txstring)
                    ' Gives the device 10 ms to answer. The Do loop then keeps reading in 10 ms
                    ' steps until the receive buffer stays empty, so a reply split across reads is
                    ' joined before the compare.
                    Threading.Thread.Sleep(10)
                    If isOpen Then
                        Log_c.writeALog("Bytes to read=" & comPort.BytesToRead.ToString)
                        If BytesToRead > 0 Then
                            Do
                                tempstring = tempstring & readExisting()
                                Threading.Thread.Sleep(10)
                            Loop Until BytesToRead = 0
                            Log_c.writeALog("rückmeldung=" & tempstring)
                            Log_c.writeALog("rückmeldungSoll=" & sollstring)
                            ' Only an exact match counts; any extra characters in the reply make
                            ' the probe fail.
                            If tempstring = sollstring Then
                                DecoderUpdateG = DeviceType.MX31ZLBasis
                                Log_c.writeALog("Es wurde ein Decoder Update Gerät  (MX31ZL) gefunden")
                                myAnzeigeTyp = "MX31ZL"
                                Exit For
                            End If
                        End If
                        ' No match on this port, so it is closed before the next one is tried.
                        ClosePort()
                    Else
                        Log_c.writeProtokoll("error port is closed")
                    End If
                End If
            Catch ex As Exception
                Log_c.writeALog("StackTrace:" & Environment.NewLine)
                Log_c.writeALog(ex.StackTrace)
                Log_c.writeALog("kommplete Exception" & Environment.NewLine)
                Log_c.writeALog(ex.ToString)
            End Try
            ' Runs after both a miss and an exception so the next port starts closed; errors while
            ' closing are ignored.
            Try
                ClosePort()
            Catch ex As Exception
            End Try
        Next portstring


        ' Second probe, tried only when the text command found nothing.
        If Me.DecoderUpdateG = DeviceType.NON Then
            Log_c.writeALog("Ab hier Decup suche")
            For Each portstring In IO.Ports.SerialPort.GetPortNames
                Try
                    PortName = portstring
                    Log_c.writeALog(portstring.ToString)
                    comPort.RtsEnable = False
                    comPort.DtrEnable = False
                    Me.comPort.WriteBufferSize = 1
                    OpenPort()
                    If Me.isOpen Then
                        Log_c.writeALog("Port is open!")
                    End If
                    Me.comPort.StopBits = IO.Ports.StopBits.Two
                    ' Sends a 10 ms RTS high pulse; any byte waiting 10 ms after the pulse is
                    ' taken as a reply, whatever its value.
                    comPort.RtsEnable = True
                    Threading.Thread.Sleep(10)
                    comPort.RtsEnable = False
                    Threading.Thread.Sleep(10)
                    Log_c.writeALog("Bytes to read=" & comPort.BytesToRead.ToString)
                    If BytesToRead > 0 Then
                        Dim instream As Byte
                        instream = ReadByte()
                        Log_c.writeALog("instream=" & instream.ToString)
                        DecoderUpdateG = DeviceType.MXDecup
                        myAnzeigeTyp = "MXDecup"
                        Log_c.writeALog("Es wurde ein Decoder Update Gerät  (MXDecup) gefunden")
                        Exit For
                    End If
                    ClosePort()
                Catch ex As Exception
                    Log_c.writeALog("StackTrace:" & Environment.NewLine)
                    Log_c.writeALog(ex.StackTrace)
                    Log_c.writeALog("kommplete Exception" & Environment.NewLine)
                    Log_c.writeALog(ex.ToString)
                End Try
                Try
                    ClosePort()
                Catch ex As Exception
                End Try
                Try
                    comPort.RtsEnable = False
                Catch ex As Exception

                End Try
            Next portstring
        End If
        ' myTyp is the type the base constructor received. A device of another kind, or no device,
        ' returns False and resets myTyp to NON.
        If myTyp = DecoderUpdateG Then
            Log_c.writeALog("Es wurde ein Decoder Update Gerät gefunden")
            RaiseBasisGefunden(Me, True)
            Return True
        End If
        myTyp = DeviceType.NON
        Log_c.writeALog("Rote Rückmeldung")
        RaiseBasisGefunden(Me, True)
        Return False
    End Function


    Public Overrides Sub sucheGeräte(GeräteTyp As DeviceType)
        switchState_(Controller.State_e.Warten)
        Log_c.writeALog("Decoder Suchen")
        RtsEnable = False
        Log_c.writeALog("Warten für einige sekunden!")
        Me.momFortschritt = 0
        ' Waits 201 steps of 10 ms, about 2 s, with progress rising to 100 (i = 100 gives 50).
        For i As Integer = 0 To 200
            Threading.Thread.Sleep(10)
            Me.momFortschritt = CInt(i / 200 * 100)


        Next
        Dim Preamble_versuche As Integer = 1
        switchState_(Controller.State_e.sucheDecoder)
        Dim n As Integer = 15

        Dim wait_time As Integer = 5
        For m As Integer = 1 To n
            momFortschritt = CInt(m / n * 100)
            Log_c.writeALog("Preamble:" & m.ToString & "/" & n.ToString)

            ' RTS goes high once, on the first round, and stays high for the rest of the search.
            If m = 1 Then
                RtsEnable = True
                Threading.Thread.Sleep(wait_time)
            End If
            ' Each round sends &HBF, &HEF, &HEF with 5 ms between the bytes.
            writeData(Convert.ToByte(&HBF))
            Threading.Thread.Sleep(wait_time)
            writeData(Convert.ToByte(&HEF))
            Threading.Thread.Sleep(wait_time)
            writeData(Convert.ToByte(&HEF))
            Threading.Thread.Sleep(wait_time)
        Next

        ' Drops bytes left over from the preamble so that the first Read_EE wait sees only the
        ' decoder's answer.
        DiscardInBuffer()
        Dim cv8 As Integer
        ' EE address 7 is CV8, because Read_EE adds one to the address; the log names 145 as the
        ' expected value.
        cv8 = Read_EE(7)
        Dim decod_ST As Integer
        ' Read_EE treats 30000 as a start-byte query and sends command 4 without an address.
        decod_ST = Read_EE(30000)
        Log_c.writeALog("CV8 ist :" & cv8.ToString & "sollte 145 sein!")
        Dim decoder_Typ As Device_c.DeviceType = DeviceType.NON
        ' Counts as a failed direct read when CV8 is not 145 or the start byte is 0 or 256, the
        ' value Read_EE returns on a timeout. typ_coll is replaced by the database IDs so that the
        ' fallback probes every known product.
        If cv8 <> 145 Or decod_ST = 0 Or decod_ST = 256 Then
            typ_coll.Clear()
            For Each typ As LorroLia.ZIMOSWDBDataSet.ProduktTypRow In LorroLia.DBManager.GetInstance.getProduktIDs(4)
                typ_coll.Add(typ.ID)
            Next
            decod_ST = AlternativeSucheDecoder()
        End If
        Log_c.writeALog("Decoder_Startbyte=" & decod_ST.ToString)

        Dim AddrHi As Integer = 0
        Dim decoderST_13_BIt As Boolean = False
        Dim softbezeichnung As String
        ' Start bytes 200 to 218 map to fixed device types with their EE size; 208, 210 and 214 to
        ' 217 set the 13-bit sound flag. Case 0 means no decoder and ends the search without
        ' raising the found event.
        Select Case decod_ST
            Case 0
                Log_c.writeProtokoll("Konnte keinen Decoder finden.")
                MsgBox("Keinen Decoder Gefunden")
                Exit Sub
            Case 200
                decoder_Typ = DeviceType.MX82
                softbezeichnung = "MX82"
                EE_Größe = 256
                AddrHi = 3
            Case 201
                decoder_Typ = DeviceType.MX620
                softbezeichnung = "MX620"
                EE_Größe = 256
                AddrHi = 3
            Case 202
                decoder_Typ = DeviceType.MX62
                softbezeichnung = "MX62"
                EE_Größe = 256
                AddrHi = 3
            Case 203
                decoder_Typ = DeviceType.MX63
                softbezeichnung = "MX63"
                EE_Größe = 256
                AddrHi = 3
            Case 204
                decoder_Typ = DeviceType.MX64
                softbezeichnung = "MX64"
                EE_Größe = 256
                AddrHi = 3
            Case 205
                decoder_Typ = DeviceType.MX64H
                softbezeichnung = "MX64H"
                EE_Größe = 256
                AddrHi = 3
            Case 206
                decoder_Typ = DeviceType.MX64D
                softbezeichnung = "MX64D"
                EE_Größe = 256
                AddrHi = 4
            Case 207
                decoder_Typ = DeviceType.MX680
                softbezeichnung = "MX680"
                EE_Größe = 256
                AddrHi = 6
            Case 208
                decoder_Typ = DeviceType.MX690
                softbezeichnung = "MX690"
                EE_Größe = 1024
                AddrHi = 1
                decoderST_13_BIt = True
            Case 209
                decoder_Typ = DeviceType.MX69
                softbezeichnung = "MX69"
                EE_Größe = 512
                AddrHi = 5
            Case 210
                decoder_Typ = DeviceType.MX640
                softbezeichnung = "MX640"
                EE_Größe = 1024
                AddrHi = 2
                decoderST_13_BIt = True
            Case 211
                decoder_Typ = DeviceType.MX630
                softbezeichnung = "MX630"
                EE_Größe = 256
                decoderST_13_BIt = False
            Case 212
                decoder_Typ = DeviceType.MX632
                softbezeichnung = "MX632"
                EE_Größe = 256
                decoderST_13_BIt = False
            Case 213
                decoder_Typ = DeviceType.MX631
                softbezeichnung = "MX631"
                EE_Größe = 256
                decoderST_13_BIt = False

            Case 214
                decoder_Typ = DeviceType.MX642
                softbezeichnung = "MX642"
                EE_Größe = 1024
                decoderST_13_BIt = True

            Case 215
                decoder_Typ = DeviceType.MX643
                softbezeichnung = "MX643"
                EE_Größe = 1024
                decoderST_13_BIt = True

            Case 216
                decoder_Typ = DeviceType.MX647
                softbezeichnung = "MX647"
                EE_Größe = 1024
                decoderST_13_BIt = True


            Case 217
                decoder_Typ = DeviceType.MX646
                softbezeichnung = "MX646"
                EE_Größe = 1024
                decoderST_13_BIt = True

            Case 218
                decoder_Typ = DeviceType.MX630_P25K22
                softbezeichnung = "MX630"
                EE_Größe = 1024
                decoderST_13_BIt = False


            ' Any other start byte is looked up in the database. A hit sets the name, the sound
            ' flag from ST = 13 and EE size 1024, then leaves through Exit Select with decoder_Typ
            ' still NON. Without a hit, the name becomes "Unbekannt" with EE size 256.
            Case Else
                For Each typ As LorroLia.ZIMOSWDBDataSet.ProduktTypRow In LorroLia.DBManager.GetInstance.getProduktIDs(4)
                    If typ.ID = decod_ST Then
                        softbezeichnung = typ.ProduktName
                        If typ.ST = 13 Then
                            decoderST_13_BIt = True
                        Else
                            decoderST_13_BIt = False
                        End If
                        EE_Größe = 1024
                        Exit Select
                    End If
                Next
                decoder_Typ = DeviceType.Decoder
                softbezeichnung = "Unbekannt"
                EE_Größe = 256

        End Select
        ' Kept for Open_SW_File, which takes its version string from the record with this ID.
        AktDecoderID = decod_ST
        Log_c.writeProtokoll("Decodertyp:" & softbezeichnung)
        Log_c.writeProtokoll("EE Größe:" & EE_Größe.ToString)
        Log_c.writeProtokoll("Sound:" & decoderST_13_BIt.ToString)
        Dim temps As New Collection
        ' Read_EE(n) reads CV n + 1. A timed-out read returns 256, so CByte throws an
        ' OverflowException; the Catch then logs it, and the event receives only the CVs added
        ' before the failure.
        Try

            Dim CV1 As New CV_c(CByte(Read_EE(0)), 1)
            Dim CV7 As New CV_c(CByte(Read_EE(6)), 7)
            Dim CV65 As New CV_c(CByte(Read_EE(64)), 65)

            Dim CV1_2 As New CV_c(CByte(Read_EE(0)), 1)
            'abweichende 16/17

            temps.Add(CV7)
            temps.Add(CV65)
            temps.Add(CV1_2)
            temps.Add(New CV_c(CByte(Read_EE(249)), 250))
            temps.Add(New CV_c(CByte(Read_EE(250)), 251))
            temps.Add(New CV_c(CByte(Read_EE(251)), 252))
            temps.Add(New CV_c(CByte(Read_EE(252)), 253))
            temps.Add(New CV_c(CByte(Read_EE(259)), 260))
            temps.Add(New CV_c(CByte(Read_EE(260)), 261))
            temps.Add(New CV_c(CByte(Read_EE(261)), 262))
            temps.Add(New CV_c(CByte(Read_EE(262)), 263))
            temps.Add(New CV_c(CByte(Read_EE(28)), 29))
            temps.Add(New CV_c(CByte(Read_EE(17)), 18))
            temps.Add(New CV_c(CByte(Read_EE(16)), 17))

        Catch ex As Exception
            Log_c.writeALog("Fehler beim CV lesen")
        End Try

        ' Reports the name, EE size, sound flag, collected CVs and start byte; progress is reset
        ' afterwards.
        RaisEventDecoder_gefunden(softbezeichnung, EE_Größe, decoderST_13_BIt, temps, decod_ST)
        Me.momFortschritt = 0

    End Sub
    ''' <summary>
    ''' Fallback search: holds RTS low for about 4 s, sends 100 rounds of the two preamble bytes,
    ''' then offers each typ_coll entry as a start byte until an answer passes the bit test. Returns
    ''' that entry, or 0 (the Byte default) when no entry is acknowledged, which sucheGeräte reports
    ''' as no decoder.
    ''' </summary>
    Private Function AlternativeSucheDecoder() As Byte
        ''NEUER STARTVERSUCH
        comPort.RtsEnable = False
        ' Waits 2001 steps of 2 ms with progress rising to 100.
        For t As Integer = 0 To 2000
            Me.momFortschritt = CInt(t / 2000 * 100)
            Threading.Thread.Sleep(2)
        Next
        comPort.RtsEnable = True
        Dim out() As Byte = {&HEF}

        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim trys As Integer = 100
        For i = 1 To trys
            Me.momFortschritt = CInt(i / trys * 100)
            ' 239 and 191 are &HEF and &HBF. Each byte is spun on until the output buffer is
            ' empty, followed by a 1 ms pause, so the bytes leave one at a time.
            out = New Byte() {239}
            writeData(out, 0, out.Length)
            Do
            Loop Until comPort.BytesToWrite <= 0
            Threading.Thread.Sleep(1)
            out = New Byte() {191}
            writeData(out, 0, out.Length)
            Do
            Loop Until comPort.BytesToWrite <= 0
            Threading.Thread.Sleep(1)
        Next
        For index As Integer = 1 To typ_coll.Count
            ' Collection items are Objects; converting an ID above 255 to Byte throws.
            startbyte = typ_coll.Item(index)
            comPort.DiscardInBuffer()
            RXflag = False
            out = New Byte() {startbyte}
            writeData(out, 0, 1)
            timerflag = False
            ' Wait_Ack returns with either RXflag or timerflag set, so this loop body runs once:
            ' one 500 ms window per candidate.
            While (Not RXflag)
                Wait_Ack()
                If timerflag Then Exit While
            End While
            If RXflag Then

                bufferinbin()
                ' Uses the same acceptance test as DatenLaden. For example, an answer of &H08
                ' passes, while &H48 fails because bit 6 is set.
                If Not bits(0) And bits(3) And Not bits(6) Then
                    Return startbyte
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Splits a byte into bits by subtracting powers of two from the top, then returns True when
    ''' bit 0 is clear and bits 3 to 7 are set. For example, 248 (&amp;HF8) gives True and 120 gives
    ''' False because bit 7 is clear. Unlike bufferinbin, it leaves the bits field untouched.
    ''' </summary>
    Private Function bufferinbin_(ByVal data As Byte) As Boolean
        Dim bitx(8) As Boolean
        Dim ack As Boolean
        Dim rest As Int16 = data

        If rest >= 128 Then
            rest = rest - 128
            bitx(7) = True
        Else
            bitx(7) = False
        End If


        If rest >= 64 Then
            rest = rest - 64
            bitx(6) = True
        Else
            bitx(6) = False
        End If


        If rest >= 32 Then
            rest = rest - 32
            bitx(5) = True
        Else
            bitx(5) = False
        End If

        If rest >= 16 Then
            rest = rest - 16
            bitx(4) = True
        Else
            bitx(4) = False
        End If

        If rest >= 8 Then
            rest = rest - 8
            bitx(3) = True
        Else
            bitx(3) = False
        End If

        If rest >= 4 Then
            rest = rest - 4
            bitx(2) = True
        Else
            bitx(2) = False
        End If

        If rest >= 2 Then
            rest = rest - 2
            bitx(1) = True
        Else
            bitx(1) = False
        End If

        ' rest is 0 or 1 here, and its conversion to Boolean gives bit 0.
        If rest Then
            bitx(0) = True
        Else
            bitx(0) = False

        End If

        ack = False
        If Not bitx(0) And bitx(3) And bitx(4) And bitx(5) And bitx(6) And bitx(7) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Waits up to 500 ms for one answer byte and stores it in inbyte with RXflag set, or returns
    ''' with timerflag set. The handler is removed before it is added, so repeated calls keep a
    ''' single subscription to Elapsed.
    ''' </summary>
    Private Sub Wait_Ack()
        RXflag = False
        timerflag = False
        Me.Timer.Interval = 500
        Me.Timer.Enabled = True
        Me.Timer.Start()
        RemoveHandler Me.Timer.Elapsed, AddressOf timer_tick
        AddHandler Me.Timer.Elapsed, AddressOf timer_tick

        ' A byte already in the buffer is taken without spinning; this path stops the timer itself
        ' and returns.
        If comPort.BytesToRead > 0 Then
            RXflag = True
            inbyte = ReadByte()
            Me.Timer.Enabled = False
            Me.Timer.Stop()
            Exit Sub
        End If
        ' Busy loop that ends on the first received byte or when timer_tick sets timerflag.
        While (Not Me.RXflag)
            If comPort.BytesToRead > 0 Then
                RXflag = True
                inbyte = ReadByte()
                Exit While
            End If
            If timerflag Then Exit While

        End While
        Me.Timer.Enabled = False
        Me.Timer.Stop()
    End Sub
    ''' <summary>
    ''' Leaves RXflag alone: only a wait that read its byte itself may end as answered.
    ''' </summary>
    Friend Overrides Sub recive_data_handler()
        MyBase.recive_data_handler()
    End Sub
    ''' <summary>
    ''' Runs on the timer's Elapsed event, on a thread other than the waiting one; Wait_Ack polls
    ''' the flag it sets.
    ''' </summary>
    Private Sub timer_tick()
        timerflag = True
    End Sub

    ''' <summary>
    ''' Asks for confirmation; any answer other than No starts a normal update with answer checking,
    ''' reloading _updateFile before DatenLaden.
    ''' </summary>
    Public Overrides Function Update() As Boolean


        msg = "Decoder " & dekodername & " bereit zum Update, wollen Sie jetzt updaten?"
        response = MsgBox(msg, MsgBoxStyle.YesNo Or MsgBoxStyle.MsgBoxSetForeground, "Updaten?")
        If response <> MsgBoxResult.No Then
            BlindProgramieren = False
            Me.UpdateDatenBereitstellen(_updateFile)
            Me.DatenLaden()
        End If

    End Function
    ''' <summary>
    ''' Forces an update without answer checking: BlindProgramieren makes DatenLaden take the start
    ''' byte from myTyp and send blocks without validating replies.
    ''' </summary>
    Public Overrides Function Reanimieren() As Boolean
        If Debugger.IsAttached Then Stop
        Me.BlindProgramieren = True
        Me.UpdateDatenBereitstellen(_updateFile)
        Me.DatenLaden()

    End Function
    ''' <summary>
    ''' Clears debugflag, so the debug PrintLine calls in DatenLaden are skipped afterwards. Returns
    ''' Open_SW_File's result as an Object because no return type is declared.
    ''' </summary>
    Public Overrides Function UpdateDatenBereitstellen(ByVal FW_file As String)
        Log_c.writeALog("UpdateDatenBereitstellen")
        Log_c.writeAParameterToString(FW_file)

        Me.debugflag = False
        Me.infile = FW_file

        Me.read_inits()
        Return Me.Open_SW_File(FW_file)
    End Function
    ''' <summary>
    ''' One record of a software list file: product ID, two version numbers and the product name.
    ''' </summary>
    Public Structure DecSW
        Public Id As Integer
        Public Hnr As Integer
        Public Nrr As Integer
        Public name As String
    End Structure
    ''' <summary>
    ''' Parses the delimited list format: the first character "D", a value "F", one skipped value,
    ''' then per record the ID, two skipped values, the name, Hnr and Nrr. A bad header only shows a
    ''' message. On Error Resume Next skips failing conversions, so a bad number leaves the previous
    ''' record's value in the reused structure. Uses file number 1, as Open_SW_File and DatenLaden
    ''' do.
    ''' </summary>
    Public Shared Function GetSWColl(ByVal SWPath As String) As List(Of DecSW)
        Dim D_MX_Parameters As New List(Of DecSW)
        On Error Resume Next
        FileOpen(1, SWPath, OpenMode.Input)
        On Error Resume Next
        Dim tempstring As String = InputString(1, 1)
        If tempstring <> "D" Then
            'genbedingt
            MsgBox("File beginnt nicht mit >D<!!!")
        End If
        Dim Dec_SoftwareComponent As DecSW
        Dim readstruct As Ret_String = Read_Value()
        If readstruct.String <> "F" Then
            'genbedingt
            MsgBox("Zweitzes Zeichen nicht >F<!!!")
        End If
        readstruct = Read_Value()
        tempstring = readstruct.String

        Do
            readstruct = Read_Value()

            Dec_SoftwareComponent.Id = CShort(readstruct.String)
            readstruct = Read_Value()
            tempstring = readstruct.String
            readstruct = Read_Value()
            tempstring = readstruct.String
            readstruct = Read_Value()
            Dec_SoftwareComponent.name = readstruct.String
            readstruct = Read_Value()
            Dec_SoftwareComponent.Hnr = CShort(readstruct.String)
            readstruct = Read_Value()
            Dec_SoftwareComponent.Nrr = CShort(readstruct.String)
            D_MX_Parameters.Add(Dec_SoftwareComponent)


            ' Reads the value after the record; a ";" delimiter means another record follows.
            readstruct = Read_Value()
        Loop While readstruct.End = ";"
        FileClose(1)
        Return D_MX_Parameters
    End Function

    ''' <summary>
    ''' Collects the product IDs of a software file into typ_coll and, in the delimited format, sets
    ''' mySwemp to "V.H" from the record whose ID equals AktDecoderID. Returns False only when the
    ''' file is missing or cannot be opened, in which case infile is cleared; any content, even
    ''' without the expected header, gives True.
    ''' </summary>
    Friend Function Open_SW_File(ByRef Swfile As String) As Boolean
        Log_c.writeALog("Open_SW_File")
        Log_c.writeAParameterToString(Swfile)
        If Not System.IO.File.Exists(Swfile) Then
            Log_c.writeALog("File not Found")
            Log_c.writeAParameterToString(Swfile)
            Open_SW_File = False
            Exit Function
        End If

        On Error Resume Next
        Me.infile = Swfile

        On Error GoTo reset
        FileOpen(1, Swfile, OpenMode.Input)

        On Error Resume Next
        Dim tempstring As String = InputString(1, 1)
        Dim decproduct, vstring, hstring As String
        Dim idstring As Int16
        Dim ende As Ret_String
        If tempstring <> "D" Then
            'optinal
            If tempstring = ";" Then    ' optimierung
                ' A file starting with ";" holds fixed-width records: a 3-character ID, 13
                ' characters, an 8-character name, 3 characters, 1 character, then a separator.
                ' ";" continues the list; anything else ends it.
                While True
                    ''Optimierung Ausnutzung von Produktdaten
                    tempstring = InputString(1, 3)
                    idstring = CShort(tempstring)
                    tempstring = InputString(1, 13)
                    decproduct = Trim(InputString(1, 8))
                    tempstring = InputString(1, 3)

                    ' For a record starting "212", the ID 212 is appended.
                    typ_coll.Add(idstring)
                    ''optimierung
                    tempstring = InputString(1, 1)
                    tempstring = InputString(1, 1)
                    If tempstring <> ";" Then
                        GoTo alternative
                    End If
                End While
            End If
            'genbedingt
            GoTo alternative
        End If

        ' Delimited format: "D", a value "F", one skipped value, then records of ID, data start,
        ' data length, name, main and sub version, and a closing value whose ";" delimiter means
        ' another record follows.
        Dim readstruct As Ret_String = Read_Value()
        If readstruct.String <> "F" Then
            'genbedingt
            GoTo alternative
        End If


        readstruct = Read_Value()
        tempstring = readstruct.String
        Do
            readstruct = Read_Value()
            idstring = CShort(readstruct.String)
            readstruct = Read_Value()
            tempstring = readstruct.String
            readstruct = Read_Value()
            tempstring = readstruct.String
            readstruct = Read_Value()
            decproduct = readstruct.String
            readstruct = Read_Value()
            vstring = readstruct.String
            readstruct = Read_Value()
            hstring = readstruct.String
            ' Only the record for the decoder found by sucheGeräte sets the version; values 23 and
            ' 5, for example, give "23.5".
            If Me.AktDecoderID = idstring Then
                Me.mySwemp = vstring & "." & hstring
            End If
            ' typ_coll is only appended here, so each call adds the file's IDs again after any
            ' earlier ones.
            typ_coll.Add(idstring)
            ende = Read_Value()
        Loop While ende.End = ";"

' Every content path ends here, closes file 1 and returns True.
alternative:

        FileClose(1)
        On Error GoTo 0
        Return True


' Reached only when FileOpen fails.
reset:
        infile = ""
        On Error GoTo 0
        Return False


    End Function
    ''' <summary>
    ''' Runs a firmware update: a wake-up preamble, a start-byte handshake, a lookup of the matching
    ''' record in infile, three setup bytes, then XOR-checked blocks of 32 or 64 bytes, each waiting
    ''' for an answer. Control moves by GoTo between labels. Every outcome ends at erfolgreich,
    ''' which lowers RTS, sends the off command and switches the controller state. Progress runs in
    ''' thirds: wait 0 to 33, preamble 33 to 66, transfer 66 to 99.
    ''' </summary>
    Private Sub DatenLaden()

        Me.Sprache_Einlesen()
        Dim txstring, tempstring As String
        txstring = "DECUP_EIN" & Chr(13)
        writeData(txstring)
        Dim ende As Ret_String
        Dim txcnt As Int16      ''bytecounter
        Dim out() As Byte

        Try
            ' Opens the debug output on file number 2; failures to open it are ignored.
            FileOpen(2, Me.Debugdatei, OpenMode.Output, OpenAccess.Write)
        Catch ex As Exception

        End Try

        ' Allows one pass through typ_coll: next_byte moves to the next entry and, after the last
        ' one, decrements trys; at 0 the search gives up.
        Me.trys = 1
        txcnt = 1

        Dim preambleAnzahl As Int16 = 100

        comPort.RtsEnable = False
        comPort.DtrEnable = False
        ' Waits about 2 s with RTS and DTR low, with progress rising from 0 to 33.
        For i = 0 To 2000
            Me.momFortschritt = CInt(i / 2000 * 100 / 3)
            Threading.Thread.Sleep(1)
        Next

        'Sendebahn freimachen
        comPort.RtsEnable = True
        out = New Byte() {&HEF}

        ' Sends 100 rounds of &HEF (239) and &HBF (191), with progress rising from 33 to 66; each
        ' byte is waited out of the output buffer before the next.
        For n = 1 To preambleAnzahl
            Me.momFortschritt = CInt(n / preambleAnzahl * 100 / 3 + 33)

            out = New Byte() {239}
            writeData(out, 0, out.Length)
            Do
            Loop Until comPort.BytesToWrite <= 0
            Threading.Thread.Sleep(1)
            out = New Byte() {191}
            writeData(out, 0, out.Length)
            Do
            Loop Until comPort.BytesToWrite <= 0
            Threading.Thread.Sleep(1)
        Next
restartupdate:
        ' Blind mode sends a fixed start byte chosen from myTyp and goes straight on; a type
        ' outside this table throws out of DatenLaden. out still holds the one-byte array from the
        ' preamble, so out(0) is valid.
        If Me.BlindProgramieren Then
            Select Case myTyp
                Case DeviceType.MX62
                    startbyte = &HCA
                Case DeviceType.MX620
                    startbyte = &HC9
                Case DeviceType.MX63
                    startbyte = &HCB
                Case DeviceType.MX630
                    startbyte = &HD3
                Case DeviceType.MX64
                    startbyte = &HCC
                Case DeviceType.MX640
                    startbyte = &HD2
                Case DeviceType.MX64D
                    startbyte = &HCE
                Case DeviceType.MX64H
                    startbyte = &HCD
                Case DeviceType.MX680
                    startbyte = &HCF
                Case DeviceType.MX69
                    startbyte = &HD1
                Case DeviceType.MX690
                    startbyte = &HD0
                Case DeviceType.MX82
                    startbyte = &HC8
                Case Else
                    Throw New Exception()
            End Select
            out(0) = startbyte
            writeData(out, 0, 1)
            Wait_Ack()
            GoTo weiter0
        End If
        ' typ_coll is 1-based and txcnt starts at 1.
        startbyte = typ_coll.Item(txcnt)
        comPort.DiscardInBuffer()
        RXflag = False
        out = New Byte() {startbyte}
        writeData(out, 0, 1)
        timercnt = 5
        timerflag = False
        ' Gives each candidate one Wait_Ack window; a reply goes to weiter0, and a timeout falls
        ' through to next_byte.
        While (Not RXflag)
            Wait_Ack()
            If timerflag Then Exit While
        End While
        If RXflag Then
            GoTo weiter0
        End If

next_byte:
        If txcnt < typ_coll.Count Then
            txcnt = txcnt + 1
        Else
            trys = trys - 1
            txcnt = 1
        End If
        ' trys is an Int16, so any nonzero value is True; with trys = 1, the list is tried once
        ' before no_update.
        If trys Then GoTo restartupdate
        GoTo no_update
weiter0:


        If debugflag Then Log_c.writeALog("Rückmeldung: ")
        ' Runs the bit test on the handshake answer. For example, &H08 has bit 3 set and bits 0
        ' and 6 clear and is accepted; &H48 has bit 6 set, so it goes to acknotok and the next
        ' candidate is tried.
        bufferinbin()
        If Not Me.BlindProgramieren Then
            If bits(0) Then GoTo acknotok
            If Not bits(3) Then GoTo acknotok
            If bits(6) Then GoTo acknotok
        End If
        If debugflag Then Log_c.writeALog("Gültig")
        'Update starten

        FileOpen(1, Me.infile, OpenMode.Binary, OpenAccess.Read)
        ' Opens the file in Binary mode, so the FileGet positions below are 1-based byte offsets.
        stringtemp = InputString(1, 1)
        If stringtemp <> "D" Then
            ' Fixed-width list: each record is a 3-character ID, 25 more characters and a
            ' separator. ":" after a record ends the list with no match (weiter2), and ";"
            ' continues. For the matching ID, the 25 characters are the data start (7), data
            ' length (6), name (8), 3 skipped characters and the type (1).
            If stringtemp = ";" Then    ' optimierung
                While True
                    ''Optimierung Ausnutzung von Produktdaten
                    stringtemp = InputString(1, 3)
                    If Val(stringtemp) = Me.startbyte Then Exit While
                    stringtemp = InputString(1, 25)
                    stringtemp = InputString(1, 1)
                    If stringtemp = ":" Then
                        GoTo weiter2
                    Else
                        If stringtemp <> ";" Then
                            GoTo corruptfile
                        End If
                    End If
                End While
                Me.datenbeginn = CInt(Val(InputString(1, 7)))
                Me.datenlaenge = CInt(Val(InputString(1, 6)))
                Me.dekodername = Trim(InputString(1, 8))
                stringtemp = InputString(1, 3)
                ' Type 2 selects 64-byte blocks; any other value selects 32-byte blocks.
                Me.dekoderart = CShort(Val(InputString(1, 1)))
                GoTo weiter1
            End If

            GoTo corruptfile
        End If
        Dim readstruct As Ret_String = Read_Value()
        If readstruct.String <> "F" Then
            'genbedingt
            GoTo corruptfile
        End If


        ' Delimited list: each record carries the ID, data start, data length, name, two version
        ' parts and the type. The first record whose ID equals startbyte is used; a record not
        ' followed by ";" ends the search without a match at weiter2.
        readstruct = Read_Value()
        stringtemp = readstruct.String
        Do
            readstruct = Read_Value()
            Dim dec_start As Int16
            dec_start = CShort(readstruct.String)
            readstruct = Read_Value()
            Me.datenbeginn = CInt(readstruct.String)
            readstruct = Read_Value()
            Me.datenlaenge = CInt(readstruct.String)
            readstruct = Read_Value()
            Me.dekodername = readstruct.String

            readstruct = Read_Value()
            Dim Vstring As String = readstruct.String
            readstruct = Read_Value()
            Dim Hstring As String = readstruct.String
            Me.mySwemp = Vstring & "." & Hstring
            ende = Read_Value()
            Me.dekoderart = CShort(ende.String)
            If dec_start = Me.startbyte Then Exit Do
            If ende.End <> ";" Then GoTo weiter2
        Loop

weiter1:
        ' The byte after datenbeginn must equal the start byte. Otherwise the software belongs to
        ' another product, whose name is looked up in dekoder, and no update is done.
        FileGet(1, data, Me.datenbeginn + 1)

        If data <> startbyte Then
            FileClose(1)
            If Me.dekoder(data) = "" Then
                stringtemp = "Geladene Software ist nicht für dieses Produkt"
            Else
                stringtemp = "Geladene Software ist für " & Me.dekoder(data)
            End If
            Log_c.writeProtokoll(stringtemp)
            Log_c.writeProtokoll("Update wird nicht durchgeführt")
            'Update kann nicht startgendet werden
            GoTo erfolgreich
        End If


        'Start Update

        Log_c.writeProtokoll(Me.Strings(25))
        If Me.debugflag Then Log_c.writeALog("Update wird gestartet")

        ' Sends the byte at datenbeginn minus one, then &H55 and &HAA; each needs an answer, and a
        ' missing answer aborts before any data is sent.
        FileGet(1, data, Me.datenbeginn)
        If Me.debugflag Then PrintLine(2, "Anzahl Blöcke")

        'Save Saveowns lesen und auswerten Save3
        out(0) = data - 1
        writeData(out, 0, 1)
        Wait_Ack()
        If Not RXflag Then GoTo abbruchupdate
        comPort.DiscardInBuffer()

        If Me.debugflag Then PrintLine(2, "Save1")
        out(0) = &H55
        writeData(out, 0, 1)
        Wait_Ack()
        If Not RXflag Then GoTo abbruchupdate
        comPort.DiscardInBuffer()
        If Me.debugflag Then PrintLine(2, "Save2")
        out(0) = &HAA
        writeData(out, 0, 1)
        Wait_Ack()
        If Not RXflag Then GoTo abbruchupdate
        If Me.debugflag Then PrintLine(2, "ByteCount")
        Me.bytecount = 0
        bytecount2 = 0
        ' filepos starts at the start-byte position and is incremented before each read, so the
        ' first data byte sent is at datenbeginn + 2 and the last at datenende. For example,
        ' datenbeginn 1000 and datenlaenge 500 send bytes 1002 to 1499.
        filepos = datenbeginn + 1
        datenende = datenbeginn + datenlaenge - 1
        'bytes übertragen
        Threading.Thread.Sleep(10)
        If Me.dekoderart = 2 Then
            GoTo temp_DEcup_holen65
        End If

' 32-byte block loop. errorcounter is reset to 6 only for a new block; retries re-enter at HOLEN1
' and keep counting down.
HOLEN:
        errorcounter = 6
HOLEN1:
        ' A frame is the block counter, 32 data bytes, and the XOR of the counter and the data.
        ' For counter 1 with data bytes &H10 and &H11 and the rest 0, the check byte is 0.
        Me.Crcbyte = 0
        Me.Crcbyte = Crcbyte Xor bytecount
        Me.out34byte(0) = bytecount
        For i = 1 To 32
            Me.filepos = filepos + 1
            ' Passing datenende inside a block jumps straight to update_ende, so the bytes already
            ' put in the frame for that block are not sent.
            If Me.filepos > Me.datenende Then
                GoTo update_ende
            End If
            FileGet(1, data, Me.filepos)
            Me.Crcbyte = Crcbyte Xor data
            Me.out34byte(i) = data
        Next i
        Me.out34byte(33) = Crcbyte
        ' Drops stale input so that Wait_Ack reads the answer to this frame.
        comPort.DiscardInBuffer()
        Me.writeData(Me.out34byte, 0, Me.out34byte.Length)

        ' Progress runs from 66 to 99. With datenlaenge 3000 and 1500 bytes done, 1500*100/3000/3
        ' + 66 = 82.67, which rounds to 83.
        momFortschritt = CInt(((filepos - Me.datenbeginn) * 100) / CInt(Me.datenlaenge) / 3 + 33 * 2)
        Log_c.writeALog(momFortschritt)
        RXflag = False
        timercnt = 10
        timerflag = False
        Wait_Ack()
        Timer.Enabled = False
        ' Blind mode skips the answer check and moves on after each wait, answered or not.
        If Not Me.BlindProgramieren Then
            If Not RXflag Then GoTo keine_antwort
            bufferinbin()
            If bits(0) Then GoTo reset_bytecount2
            If Not bits(3) Then GoTo reset_bytecount2
            If bits(6) Then GoTo reset_bytecount2
        End If

        ' The counter wraps from 255 to 0 so it fits the frame's first byte; bytecount2 keeps the
        ' full block count.
        bytecount = bytecount + 1
        If bytecount = 256 Then bytecount = 0
        bytecount2 = bytecount2 + 1

        GoTo HOLEN
' Works like HOLEN with 64-byte blocks and 66-byte frames; abbruch is checked before every byte
' and aborts the update.
temp_DEcup_holen65:

        errorcounter = 6
temp_HOLEN1:
        Me.Crcbyte = 0
        Me.Crcbyte = Crcbyte Xor bytecount
        Me.out66byte(0) = bytecount
        For i = 1 To 64
            If abbruch Then
                abbruch = False
                GoTo abbruchupdate
            End If
            Me.filepos = filepos + 1
            If Me.filepos > Me.datenende Then
                GoTo update_ende
            End If
            FileGet(1, data, Me.filepos)
            Me.Crcbyte = Crcbyte Xor data
            Me.out66byte(i) = data
        Next i
        Me.out66byte(65) = Crcbyte
        comPort.DiscardInBuffer()
        Me.writeData(Me.out66byte, 0, Me.out66byte.Length)

        Me.momFortschritt = CInt(((filepos - Me.datenbeginn) * 100) / CInt(Me.datenlaenge) / 3 + 33 * 2)
        Log_c.writeALog(momFortschritt)
        RXflag = False
        timercnt = 10
        timerflag = False
        Wait_Ack()
        Timer.Enabled = False
        If Not Me.BlindProgramieren Then
            If Not RXflag Then GoTo keine_antwort
            bufferinbin()
            If bits(0) Then GoTo reset_bytecount65
            If Not bits(3) Then GoTo reset_bytecount65
            If bits(6) Then GoTo reset_bytecount65
        End If
        bytecount = bytecount + 1
        If bytecount = 256 Then bytecount = 0
        bytecount2 = bytecount2 + 1

        GoTo temp_DEcup_holen65

update_ende:

        System.Threading.Thread.Sleep(50)
        Log_c.writeProtokoll(Me.Strings(37))

        If Me.debugflag Then PrintLine(2, "")
        momFortschritt = 0

        If Me.debugflag Then PrintLine(2, "Erfolgreich beendet")
        RaisEventDecoderUpdatefertig()
        FileClose(1)
        GoTo erfolgreich

' An answer with bit 0 clear and bits 3 and 6 set, such as &H48, is a CRC error, and the block is
' sent again. Any other failed answer goes to reset_bytecount1 and ends the update.
reset_bytecount2:
        If bits(0) Then
            GoTo reset_bytecount1
        End If
        If Not bits(3) Then
            GoTo reset_bytecount1
        End If
        If Not bits(6) Then
            GoTo reset_bytecount1
        End If

        Log_c.writeProtokoll("CRC-Fehler " & CStr(Me.filepos) & " " & CStr(errorcounter))
        If Me.debugflag Then PrintLine(2, "*** Ungültig ***")

        ' Allows at most six sends per block: errorcounter starts at 6 and the sixth failure
        ' brings it to 0. Rewinding filepos by 32 resends the same bytes with the same counter.
        errorcounter = errorcounter - 1
        If errorcounter = 0 Then GoTo abbruchupdate
        filepos = filepos - 32
        GoTo HOLEN1
' Same handling for 64-byte frames, rewinding filepos by 64.
reset_bytecount65:
        If bits(0) Then
            GoTo reset_bytecount1
        End If
        If Not bits(3) Then
            GoTo reset_bytecount1
        End If
        If Not bits(6) Then
            GoTo reset_bytecount1
        End If
        Log_c.writeProtokoll("CRC-Fehler " & CStr(Me.filepos) & " " & CStr(errorcounter))
        ''Error Logdatei schreiben usw
        errorcounter = errorcounter - 1
        If errorcounter = 0 Then GoTo abbruchupdate
        filepos = filepos - 64
        GoTo temp_HOLEN1
' Reached when no candidate start byte got a valid answer.
no_update:
        If Me.debugflag Then PrintLine(2, "Kein Decoder gefunden")
        Log_c.writeProtokoll(Me.Strings(26))
        GoTo erfolgreich

abbruchupdate:
        If Me.debugflag Then PrintLine(2, "*** Abbruch ***")
        FileClose(1)
        GoTo erfolgreich

reset_bytecount1:
        Log_c.writeProtokoll(Me.Strings(30))
        FileClose(1)
        GoTo erfolgreich

' Reached when an answer failed the bit test; the next candidate is tried.
acknotok:
        Log_c.writeProtokoll(Me.Strings(31))
        If Me.debugflag Then PrintLine(2, "Ack ungültig")
        GoTo next_byte
corruptfile:

        Log_c.writeProtokoll(Me.Strings(32))
        FileClose(1)
        GoTo erfolgreich
' Reached when the handshake worked but the file has no record for this start byte.
weiter2:
        FileClose(1)

        If Me.dekoder(startbyte) = "" Then
            stringtemp = "Unbekannter Dekoder gefunden"
        Else
            stringtemp = Me.dekoder(startbyte) & " gefunden"
        End If

        Log_c.writeProtokoll("Verbindungsaufbau erfolgreich")
        Log_c.writeProtokoll(stringtemp)
        Log_c.writeProtokoll("Softwarefile enthält keine Software")
        Log_c.writeProtokoll("für dieses Produkt")
        GoTo erfolgreich

' Reached when a block got no answer within the wait; closes the file and falls through into
' erfolgreich.
keine_antwort:
        FileClose(1)

' Common exit for every path, success or not: RTS goes low, the off command is sent, and the state
' switch depends on whether the port is still open.
erfolgreich:

        comPort.RtsEnable = False
        comPort.RtsEnable = False
        tempstring = "DECUP_AUS" & Chr(13)
        writeData(tempstring)
        If isOpen Then
            State = Status_e.Keine_Verbindung
            switchState_(Controller.State_e.KeineVerbindung)
        Else
            switchState_(Controller.State_e.DecoderGefundnen)
        End If

        If debugflag Then FileClose(2)

    End Sub

    ''' <summary>
    ''' Loads the IniFile record from the init file in binary form; errors are ignored, and an empty
    ''' LastVerz falls back to DecSoftdir.
    ''' </summary>
    Private Sub read_inits()
        On Error Resume Next
        FileOpen(2, Me.Initdatei, OpenMode.Binary)

        FileGet(2, Me.IniFile)

        FileClose(2)
        If Me.IniFile.LastVerz = "" Then
            Me.IniFile.LastVerz = Me.DecSoftdir

        End If

        On Error GoTo 0


    End Sub
    ''' <summary>
    ''' Reads file number 1 one character at a time until ".", ":", ";" or a tab, and returns the
    ''' text before it together with the delimiter; for "212;" it returns String "212" and End ";".
    ''' There is no end-of-file check, so a read past the end raises an error that the caller's
    ''' error handling receives.
    ''' </summary>
    Private Shared Function Read_Value() As Ret_String
        Dim temp As Ret_String
        temp.String = ""
        Dim data As String

        Do
            data = InputString(1, 1)
            Select Case data
                Case "."
                    GoTo zurückgeben
                Case ":"
                    GoTo zurückgeben
                Case ";"
                    GoTo zurückgeben
                Case vbTab
                    GoTo zurückgeben
                Case Else
                    temp.String = temp.String & data
            End Select
        Loop
zurückgeben:
        temp.[End] = data

        Return temp
    End Function
    ''' <summary>
    ''' Reads the language file as Input tokens. A header up to "Anfang_Strings" gives the current
    ''' language number. After it, each "ID" token sets a string ID, and a following language key
    ''' "1" to "10" with its text fills Strings(ID) when the key matches the current language. For
    ''' example, ID, 25, 3, "text" with current language 3 sets Strings(25).
    ''' </summary>
    Private Sub Sprache_Einlesen()

        Dim sprachen_anzahl As Int16
        Dim akt_sprache As Int16
        Dim sprachen(30) As String
        Dim Einlese_string_1 As String
        Dim Einlese_string_2 As String
        Dim sprache_id As Int16
        Dim temp As String = ""
        Dim temp1 As String = ""
        Dim temp2 As String = ""
        Dim id_neu As String
        On Error GoTo reset

        FileOpen(1, Me.Sprachdatei, OpenMode.Input)
        On Error Resume Next

        Do Until EOF(1)

            Input(1, temp)
            Select Case temp
                Case "Anzahl_Sprachen"
                    Input(1, sprachen_anzahl)

                Case "Aktuelle_Sprache"
                    Input(1, akt_sprache)

                Case "Sprache"
                    Input(1, Einlese_string_1)

                    ' The language index is read as text and used as an index into sprachen, whose
                    ' bounds are 0 to 30.
                    Input(1, sprachen(Einlese_string_1))


                Case "Anfang_Strings"
                    Exit Do

            End Select
        Loop


        Do Until EOF(1)
            Input(1, temp)
            Select Case temp
                Case "ID"
                    Input(1, id_neu)

                Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "10"
                    Input(1, Einlese_string_2)
                    sprache_id = CShort(Val(temp))
                    If sprache_id = akt_sprache Then
                        ''beim ersten mal Range überprüfen
                        Strings(CShort(Val(id_neu))) = Einlese_string_2
                    End If

            End Select
        Loop
        FileClose(1)
' Reached after reading, or directly when FileOpen fails. Only entries that are still empty get a
' default, so texts from the file take precedence.
reset:
        On Error Resume Next
        If Strings(0) = "" Then Strings(0) = "The comm port should be located automatically."
        If Strings(1) = "" Then Strings(1) = "If not, please select the comm port manually."
        If Strings(2) = "" Then Strings(2) = "Exit"
        If Strings(3) = "" Then Strings(3) = "Next"
        If Strings(4) = "" Then Strings(4) = "MXDECUP not found"
        If Strings(5) = "" Then Strings(5) = "MXDECUP on"
        If Strings(6) = "" Then Strings(6) = "found"
        If Strings(7) = "" Then Strings(7) = "Back"
        If Strings(8) = "" Then Strings(8) = "Press 'File open' and select the file from your folder (if not on your PC, download from the TALROTO web site before continuing)."
        If Strings(9) = "" Then Strings(9) = "The available decoder and software versions are displayed on the left."
        If Strings(10) = "" Then Strings(10) = "Select the proper decoder from the list."
        If Strings(11) = "" Then Strings(11) = "File open"
        If Strings(12) = "" Then Strings(12) = "Please select a software file"
        If Strings(13) = "" Then Strings(13) = "Software selection"
        If Strings(14) = "" Then Strings(14) = "Comm port selection"
        If Strings(15) = "" Then Strings(15) = "For multiple programming"
        If Strings(16) = "" Then Strings(16) = "No Query"
        If Strings(17) = "" Then Strings(17) = "If problems with acknowledgement"
        If Strings(18) = "" Then Strings(18) = "Program without acknowledgement"
        If Strings(19) = "" Then Strings(19) = "Function is not available if more than one decoder was selected on previous page."
        If Strings(20) = "" Then Strings(20) = "Start update!"
        If Strings(21) = "" Then Strings(21) = "Update decoder"
        If Strings(22) = "" Then Strings(22) = "Comm port open"
        If Strings(23) = "" Then Strings(23) = "Connecting to decoder..."
        If Strings(24) = "" Then Strings(24) = "will be programmed without ack"
        If Strings(25) = "" Then Strings(25) = "Update in progress"
        If Strings(26) = "" Then Strings(26) = "Connection failed"
        If Strings(27) = "" Then Strings(27) = "File can't be opened"
        If Strings(28) = "" Then Strings(28) = "Update failed on position"
        If Strings(29) = "" Then Strings(29) = "Error opening Comm port"
        If Strings(30) = "" Then Strings(30) = "Acknowledgement not received"
        If Strings(31) = "" Then Strings(31) = "Corrupt acknowledgement"
        If Strings(32) = "" Then Strings(32) = "Software file is corrupt"
        If Strings(33) = "" Then Strings(33) = "Comm port closed"
        If Strings(34) = "" Then Strings(34) = "found, would you like to update?"
        If Strings(35) = "" Then Strings(35) = "Decoder found"
        If Strings(36) = "" Then Strings(36) = "Timeout at Position"
        If Strings(37) = "" Then Strings(37) = "Update finished"
        If Strings(38) = "" Then Strings(38) = "Language"
        If Strings(39) = "" Then Strings(39) = "Change"
        If Strings(40) = "" Then Strings(40) = "Press 'Online-Update' to check for a software"

    End Sub
    ''' <summary>
    ''' Splits inbyte into bits by subtracting 128, 64 and so on down to 2. For &amp;H1C (28), 16, 8
    ''' and 4 are subtracted, which sets bits 4, 3 and 2; the remainder 0 becomes bits(0) = False.
    ''' </summary>
    Private Sub bufferinbin()
        Me.temp1 = Me.inbyte
        If Me.temp1 >= 128 Then
            Me.temp1 = Me.temp1 - 128
            Me.bits(7) = True
        Else
            Me.bits(7) = False
        End If
        If Me.temp1 >= 64 Then
            Me.temp1 = Me.temp1 - 64
            Me.bits(6) = True
        Else
            Me.bits(6) = False
        End If
        If Me.temp1 >= 32 Then
            Me.temp1 = Me.temp1 - 32
            Me.bits(5) = True
        Else
            Me.bits(5) = False
        End If

        If Me.temp1 >= 16 Then
            Me.temp1 = Me.temp1 - 16
            Me.bits(4) = True
        Else
            Me.bits(4) = False
        End If

        If Me.temp1 >= 8 Then
            Me.temp1 = Me.temp1 - 8
            Me.bits(3) = True
        Else
            Me.bits(3) = False
        End If

        If Me.temp1 >= 4 Then
            Me.temp1 = Me.temp1 - 4
            Me.bits(2) = True
        Else
            Me.bits(2) = False
        End If

        If Me.temp1 >= 2 Then
            Me.temp1 = Me.temp1 - 2
            Me.bits(1) = True
        Else
            Me.bits(1) = False
        End If
        ' The remainder is 0 or 1 and converts to False or True.
        Me.bits(0) = Me.temp1
    End Sub



    ''' <summary>
    ''' Short wake-up and identification before sound loading: about 2.1 s with RTS low, RTS high,
    ''' and 10 preamble rounds written straight to the port. CV8 must then read 145, or the function
    ''' returns False. The start byte sets EE_Größe and myAnzeigeTyp for six known values; others
    ''' get "Decoder" and 256.
    ''' </summary>
    Public Overrides Function DecoderSoundVorbereiten_() As Boolean

        ''NEUER STARTVERSUCH
        Me.momFortschritt = 0
        comPort.RtsEnable = False
        Log_c.writeALog("Warten für einige secunden!")

        For i = 0 To 20
            Threading.Thread.Sleep(100)
        Next

        Me.momFortschritt = 100
        comPort.RtsEnable = True

        For i = 1 To 10
            Me.comPort.Write(Convert.ToByte(&HBF))
            Threading.Thread.Sleep(0)
            Me.comPort.Write(Convert.ToByte(&HEF))
            Threading.Thread.Sleep(0)
            Me.comPort.Write(Convert.ToByte(&HEF))
            Threading.Thread.Sleep(0)
        Next

        Dim decod_ST As Integer
        Me.momFortschritt = 0
        comPort.DiscardInBuffer()
        decod_ST = Me.Read_EE(7)
        If decod_ST <> 145 Then
            MsgBox("Error Decoder not found", MsgBoxStyle.Critical)
            Me.momFortschritt = 0
            ' Exit Function here returns False, the Boolean default.
            Exit Function
        End If
        Me.momFortschritt = 50
        decod_ST = Me.Read_EE(30000)

        Dim typstring As String
        Dim decoderhi As Integer = 0
        Dim dec13bit As Boolean = False

        Select Case decod_ST
            Case 201
                typstring = "MX620"
                EE_Größe = 256
                decoderhi = 3
            Case 207
                typstring = "MX680"
                EE_Größe = 256
                decoderhi = 6
            Case 206
                typstring = "MX64D"
                EE_Größe = 256
                decoderhi = 4
            Case 209
                typstring = "MX69"
                EE_Größe = 512
                decoderhi = 5
            Case 208
                typstring = "MX690"
                EE_Größe = 1024
                decoderhi = 1
                dec13bit = True
            Case 210
                typstring = "MX640"
                EE_Größe = 1024
                decoderhi = 2
                dec13bit = True
            Case Else
                typstring = "Decoder"
                EE_Größe = 256
        End Select

        myAnzeigeTyp = typstring
        Me.momFortschritt = 0
        Return True
    End Function
    ''' <summary>
    ''' Reads one EEPROM cell bit by bit. It sends command 1 with the address high and low bytes, or
    ''' command 4 alone for 30000, then waits for eight answers, sending 255 before each answer
    ''' after the first. Bit i is set when answer i is &amp;H1C; &amp;H1C at i = 0 and 3 gives 9.
    ''' Reads repeat until two in a row agree, and a timeout returns 256.
    ''' </summary>
    Private Function Read_EE(ByVal EE_Adr As Integer) As Integer
        ' CV_c is built with the address plus one, so EE address 7 addresses CV8.
        Dim Adr_temp As New CV_c(EE_Adr + 1)
        Me.DataRecive_Handler = True
        comPort.DiscardInBuffer()
        Me.DataRecive_Handler = True

        ''löschen CV
        Dim CV_temp As Integer = 0

        If EE_Adr = 30000 Then
            writeData(CByte(4))

        Else
            writeData(CByte(1))
            writeData(Adr_temp.AdrHi)
            writeData(Adr_temp.AdrLo)

        End If
        For i = 0 To 7
            comPort.DiscardInBuffer()
            If i > 0 Then writeData(CByte(255))
            Wait_Ack()
            If Not Me.RXflag Then
                GoTo stop_while
            End If
            If Me.inbyte = &H1C Then
                CV_temp = CV_temp + 2 ^ i
            End If
        Next
        ' There is no retry limit: the loop ends only on two equal consecutive reads or on a
        ' timeout.
        Do

            Dim CV_temp2 As Integer = 0
            If EE_Adr = 30000 Then
                writeData(CByte(4))

            Else
                writeData(CByte(1))
                writeData(Adr_temp.AdrHi)
                writeData(Adr_temp.AdrLo)

            End If
            For i = 0 To 7

                comPort.DiscardInBuffer()
                If i > 0 Then writeData(CByte(255))
                Wait_Ack()
                If Not Me.RXflag Then
                    GoTo stop_while
                End If
                If Me.inbyte = &H1C Then
                    CV_temp2 = CV_temp2 + 2 ^ i
                End If
            Next
            If CV_temp = CV_temp2 Then
                Return CV_temp
            Else
                CV_temp = CV_temp2
            End If


        Loop


stop_while:

        CV_temp = 256

        Return CV_temp
    End Function
    ''' <summary>
    ''' Writes sound data in phases: an erase, then 256-byte flash pages each followed by an XOR
    ''' check byte, then the decoder's CVs as five-byte writes. Missing answers for pages and CVs
    ''' add to one running total, and more than 10 end the phase with a timeout message. Returns
    ''' erfolg after aus resets progress and lowers RTS.
    ''' </summary>
    Public Overrides Function ladeSound(decoder As Decoder_c) As Boolean
        Dim erfolg As Boolean = True
        Try
            Me.momFortschritt = 0
            Dim seitenZähler As Integer = 0

            'Schreiben Flash
            Dim l As Integer
            Dim out1(3) As Byte
            ' Erase command. The wait for its answer is 60 s, or 1 s for one device type.
            out1(0) = 3
            out1(1) = &H55
            out1(2) = &HFF
            out1(3) = &HFF
            writeData(out1)
            Dim timeoutt As Integer = 60000
            If decoder.myTyp = DeviceType.MX640 Then
                timeoutt = 1000
            End If
            Wait_Ack(timeoutt)
            If Not Me.RXflag Then
                MsgBox("Decoder Timeout <Clear Flash >", MsgBoxStyle.Critical)
                Return False
            End If
            momFortschritt = 50
            Dim ergebnis As Integer = 0
            l = 0
            Dim sendbyte(3) As Byte
            sendbyte(0) = 3
            sendbyte(1) = &H55
            sendbyte(2) = &H0

            Do While decoder.zpp.Sound_array_Flash.Length > l
                ' Return here leaves before aus, so RTS and progress are not reset on cancel.
                If Me.abbruch Then
                    Me.abbruch = False

                    Return False
                End If

                seitenZähler = seitenZähler + 1
                ' The page header is 3, &H55, the high page byte and the low page byte. l is a
                ' multiple of 256, so l/256 is exact. For l = 76800 (page 300), the low byte is
                ' 300 Mod 256 = 44, and sendbyte(2) is 1 because page 255 has been sent.
                sendbyte(3) = CByte(l / 256 Mod 256)

                Dim sendflashbyte_hi(256) As Byte


                ' The flash data length must be a multiple of 256. A shorter last page makes
                ' Array.Copy throw, and the Catch below reports the load as failed.
                Array.Copy(decoder.zpp.Sound_array_Flash, l, sendflashbyte_hi, 0, 256)
                l = l + 256

                ' The check byte is the XOR of the 256 data bytes, stored in the 257th element.
                Dim crc1 As Byte = 0
                For j = 0 To 255

                    crc1 = crc1 Xor sendflashbyte_hi(j)


                Next

                sendflashbyte_hi(256) = crc1


                writeData(sendbyte)
                writeData(sendflashbyte_hi)

                Wait_Ack()
                ' A missing answer rewinds l so the same page is sent again; the failure count is
                ' not reset per page.
                If Not Me.RXflag Then
                    ergebnis = ergebnis + 1
                    l = l - 256
                End If
                If ergebnis > 10 Then
                    MsgBox("Error timeout")
                    erfolg = False
                    ' Exit Do ends only the page phase; the CV phase still runs with erfolg
                    ' already False.
                    Exit Do
                End If
                If sendbyte(3) = 255 Then
                    sendbyte(2) = sendbyte(2) + 1
                End If

                Log_c.writeALog(Me.momFortschritt.ToString)
                Me.momFortschritt = CInt(l / (decoder.zpp.Sound_array_Flash.Length / 100))

            Loop

            ergebnis = 0

            Dim out2(4) As Byte
            out2(0) = 2
            out2(1) = &HAA

            Dim cvZähler As Integer = 0
            ' Each CV is sent as 2, &HAA, address high, address low, value; CVs 1, 7, 8 and 260 to
            ' 263 are skipped. A CV is written with retries until it is answered, then sent a
            ' second time. A missing second answer counts as a failure and lowers cvZähler, which
            ' only affects progress.
            For Each cv As CV_c In decoder.zpp.Sound_array_E
                cvZähler += 1
                If Me.abbruch Then
                    Me.abbruch = False

                    Return False

                End If
                Do
                    If cv.Number = 774 Then
                        Threading.Thread.Sleep(1)
                    End If
                    Select Case cv.Number
                        Case 1, 7, 8, 260, 261, 262, 263
                            Threading.Thread.Sleep(1)
                            GoTo weiter
                    End Select

                    out2(2) = cv.AdrHi
                    out2(3) = cv.AdrLo
                    out2(4) = cv.Value
                    writeData(out2, 0, 5)
                    Wait_Ack()
                    If Me.RXflag Then Exit Do
                    ergebnis = ergebnis + 1
                Loop Until ergebnis > 10
                If ergebnis > 10 Then
                    MsgBox("Error timeout")
                    erfolg = False
                    GoTo aus
                End If
                writeData(out2, 0, 5)
                Wait_Ack()
                If Not Me.RXflag Then
                    ergebnis = ergebnis + 1
                    cvZähler = cvZähler - 1
                End If
                If ergebnis > 10 Then
                    MsgBox("Error timeout")
                    erfolg = False
                    GoTo aus
                End If
weiter:

                Log_c.writeALog("CV:" & Me.momFortschritt.ToString & "%")
                ' Progress example: 50 CVs done out of 200 gives 50/(200/100) = 25.
                Me.momFortschritt = CInt(cvZähler / (decoder.zpp.Sound_array_E.Count / 100))
            Next
        Catch ex As Exception
            ' A short last page or a transfer error: the sound is not complete.
            erfolg = False
        End Try
aus:
        Me.momFortschritt = 0
        comPort.RtsEnable = False
        switchState_(Controller.State_e.DecoderGefundnen)
        Return erfolg
    End Function
    ''' <summary>
    ''' Writes the four values to CVs 260 to 263 with the same five-byte frame. A missing answer
    ''' repeats the same CV by stepping i back, and more than 10 misses in total return False.
    ''' Success sets mycolor to ARGB C0, FF, C0.
    ''' </summary>
    Public Overrides Function LoadCode(ByVal CV260 As Byte, ByVal CV261 As Byte, ByVal CV262 As Byte, ByVal CV263 As Byte) As Boolean
        Try
            Me.DataRecive_Handler = True
            State = Status_e.Decoder_sound_laden
            Dim ergebnis As Integer = 0
            Dim l As Integer = 0
            ergebnis = 0
            Dim snd_ee_array(3) As CV_c
            snd_ee_array(0) = New CV_c(CV260, 260)
            snd_ee_array(1) = New CV_c(CV261, 261)
            snd_ee_array(2) = New CV_c(CV262, 262)
            snd_ee_array(3) = New CV_c(CV263, 263)
            Dim out2(4) As Byte
            out2(0) = 2
            out2(1) = &HAA
            For i = 0 To 3
                out2(2) = snd_ee_array(i).AdrHi
                out2(3) = snd_ee_array(i).AdrLo
                out2(4) = snd_ee_array(i).Value
                writeData(out2, 0, 5)
                Wait_Ack()
                If Not Me.RXflag Then
                    ergebnis = ergebnis + 1
                    i = i - 1
                End If
                If ergebnis > 10 Then
                    MsgBox("Error timeout")
                    Return False
                End If
            Next


        Catch ex As Exception
            MsgBox("Error")
            Return False
        End Try

        Me.mycolor = Color.FromArgb(&HC0, &HFF, &HC0)
        Return True

    End Function
    ''' <summary>
    ''' Writes every CV in Sound_array_E except 7 and 8, retrying unanswered ones; more than 10
    ''' misses in total stop with a message. Exceptions are swallowed, and progress is reset and RTS
    ''' lowered in every case.
    ''' </summary>
    Public Sub ladeCVs(ByRef decoder As Decoder_c)


        Try
            Me.DataRecive_Handler = True
            State = Status_e.Decoder_sound_laden

            Me.momFortschritt = 0
            Dim ergebnis As Integer = 0
            Dim fortschritt As Integer = 0
            Dim l As Integer = 0
            Dim akt_fortschritt As Integer = 0
            Dim out2(4) As Byte
            out2(0) = 2
            out2(1) = &HAA

            Dim cvZähler As Integer = 0
            For Each cv As CV_c In decoder.zpp.Sound_array_E
                Do
                    ' Incremented on each attempt, so retries also advance the progress value.
                    cvZähler += 1

                    If cv.Number = 7 Or cv.Number = 8 Then GoTo weiter
                    out2(2) = cv.AdrHi
                    out2(3) = cv.AdrLo
                    out2(4) = cv.Value
                    writeData(out2, 0, 5)
                    Wait_Ack()
                    If Me.RXflag Then Exit Do
                    ergebnis = ergebnis + 1
                Loop Until ergebnis > 10
                If ergebnis > 10 Then
                    MsgBox("Error timeout")
                    GoTo aus
                End If
weiter:

                Me.momFortschritt = CInt(cvZähler / (decoder.zpp.Sound_array_E.Count / 100))

            Next
        Catch ex As Exception

        End Try
aus:
        Me.momFortschritt = 0
        comPort.RtsEnable = False
    End Sub
    ''' <summary>
    ''' Replaces decoder.zpp and reads EE addresses 0 to EE_Größe - 1 as CVs 1 to EE_Größe. A
    ''' timed-out read (256) asks whether to retry or cancel, and Cancel returns False with the list
    ''' read so far. abbruch stops the loop but still returns True. Progress example: EE_Größe 256
    ''' and i = 127 give 50.
    ''' </summary>
    Public Overrides Function read_all_CV(ByRef decoder As Decoder_c) As Boolean
        decoder.zpp = New LorroLia.DatenHandlingSound

        ''ReadCV
        Dim Wert As Integer
        For i As Integer = 0 To Me.EE_Größe - 1
            Me.momFortschritt = CInt((i + 1) / EE_Größe * 100)
            Dim chk As Boolean = False
            Do
                Wert = Me.Read_EE(i)
                If Wert < 256 And Wert >= 0 Then
                    chk = True
                Else
                    If MsgBox("TimeOut aufgetreten abbruch?", MsgBoxStyle.RetryCancel) = MsgBoxResult.Cancel Then
                        Return False
                    End If
                End If
            Loop Until chk

            decoder.zpp.Sound_array_E.Add(New CV_c(CByte(Wert), i + 1))
            If Me.abbruch Then
                Me.abbruch = False
                Exit For
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Same wait with a timeout in milliseconds chosen by the caller and without the early check
    ''' for a waiting byte; the loop takes such a byte on its first pass.
    ''' </summary>
    Private Sub Wait_Ack(ByVal timeout As Integer)

        RXflag = False
        timerflag = False

        Me.Timer.Interval = timeout
        Me.Timer.Enabled = True
        Me.Timer.Start()
        RemoveHandler Me.Timer.Elapsed, AddressOf timer_tick
        AddHandler Me.Timer.Elapsed, AddressOf timer_tick

        While (Not Me.RXflag)

            If comPort.BytesToRead > 0 Then
                RXflag = True
                inbyte = ReadByte()

                Exit While
            End If
            If timerflag Then Exit While

        End While
        Me.Timer.Enabled = False
        Me.Timer.Stop()
    End Sub

End Class
