' Drives a serial link to a base unit. connect probes each port, speed and handshake with a text
' query, and command_station_equipment_query then switches to binary framing, reads the device
' type, software number and CAN number, and starts the receive path and the keep-alive. Outgoing
' payloads pass through Sende, which puts a rolling ID in front, adds a table-driven CRC-8,
' escapes control bytes with DLE and wraps the result in SOH SOH … EOT. Incoming bytes reach
' recive_data_handler from DataReceived or from polling timers; it collects one raw frame, and
' Daten_Auswerten decodes it as a short frame or, from 14 bytes on, as a long frame with CRC-16,
' then acknowledges it and raises events. The constructor fills the CRC tables, and every frame is
' built or checked only after that.
Option Explicit On
Public Class Basis_alt_c
    Inherits Device_c
    Implements I_sende
    ''' <summary>
    ''' Framing byte values used by the encoders and decoders below. Each frame starts with two SOH
    ''' and ends with EOT, and a byte that collides with a framing value is sent as DLE followed by
    ''' that byte XOR 32.
    ''' </summary>
    Const SOH As Byte = 1
    Const STX As Byte = 26
    Const ETX As Byte = 3
    Const EOT As Byte = 23
    Const DLE As Byte = 16
    ''' <summary>
    ''' Rolling sequence byte that encode_short_frame writes first into every short frame. It starts
    ''' at 0 and advances once per encoded frame.
    ''' </summary>
    Private ID As Byte


    ''' <summary>
    ''' connect tries these handshakes in this order for each port and speed, so RTS/CTS is probed
    ''' before no handshake.
    ''' </summary>
    Public handshake_arr As IO.Ports.Handshake() = New IO.Ports.Handshake() {IO.Ports.Handshake.RequestToSend, IO.Ports.Handshake.None}
    ''' <summary>
    ''' Lookup tables that define_crc fills once from the constructor. Each has 256 entries, so any
    ''' byte value can index it directly.
    ''' </summary>
    Private crc8_arr_wert(255) As Byte
    Private CRC16_Hi(255) As Byte
    Private CRC16_Lo(255) As Byte
    Protected Friend WithEvents comPort As IO.Ports.SerialPort = New IO.Ports.SerialPort
    ''' <summary>
    ''' While False, recive_data_handler returns at once and leaves every waiting byte in the port
    ''' for code that reads it directly.
    ''' </summary>
    Protected Friend DataRecive_Handler As Boolean = True 'ob in die serial event eine daten auswertung durchgeführt wird oder nicht
    ''' <summary>
    ''' Selects the escape set in encode_short_frame. command_station_equipment_query sets it from
    ''' the first binary reply: True when that reply's third byte is 128, otherwise False.
    ''' </summary>
    Private neueBinärkommunikation As Boolean = True
    ''' <summary>
    ''' command_station_equipment_query sets this for the three recognised device codes. Any other
    ''' code leaves it unchanged.
    ''' </summary>
    Public myAnzeigeTyp As String

    ''' <summary>
    ''' Running byte counters: reads add through AddtoRecived and writes through AddtoTransmitted.
    ''' No member here resets them.
    ''' </summary>
    Private r_bytes As Integer = 0
    Private t_bytes As Integer = 0
    Private state_ As Status_e
    ''' <summary>
    ''' Only the second constructor fills these. An empty forceport means connect uses each
    ''' enumerated port name as it is.
    ''' </summary>
    Dim forceport As String = ""
    Dim forceHandshake As Boolean = False
    Dim handshaketoForce As IO.Ports.Handshake = Nothing
    ''' <summary>
    ''' Daten_Auswerten raises GerätDataIncoming, Fahrpult_gefunden and suche_fahrpult from received
    ''' frames. Basisgerät_gefunden reports the result of connect.
    ''' </summary>
    Public Event GerätDataIncoming(lastframe As Byte())
    Protected Friend Delegate Sub Basisgerät_gefundenEventHandler(sender As Object, e As Boolean)
    Protected Friend Event Basisgerät_gefunden As Basisgerät_gefundenEventHandler
    Public Delegate Sub Fahrpult_gefundenEventHandler(empstream As Byte())
    Public Event Fahrpult_gefunden As Fahrpult_gefundenEventHandler

    ''' <summary>
    ''' Decoder_gefunden_, Decoder_update_fertig and SwitchState are raised only through the Friend
    ''' wrappers at the end of the class.
    ''' </summary>
    Public Delegate Sub Decoder_gefunden_EventHandler(typ As String, cvlen As Integer, sound As Boolean, cv_coll As Collection, Decoder_Startbyte As Integer)
    Public Event Decoder_gefunden_ As Decoder_gefunden_EventHandler
    Public Delegate Sub Decoder_update_fertigEventHandler()
    Public Event Decoder_update_fertig As Decoder_update_fertigEventHandler
    Public Event SwitchState(state As Controller.State_e)
    Friend Delegate Sub UpdateFertig_Delegate()
    Friend UpdateFertig As UpdateFertig_Delegate
    Public Delegate Sub suche_fahrpultEventHandler()
    Public Event suche_fahrpult As suche_fahrpultEventHandler

    ''' <summary>
    ''' Within this class, the constructor sets Keine_Verbindung, connect sets Suche_Basisgerät, and
    ''' ClosePort acts on Decoder_sound_laden. The other values are only stored through State.
    ''' </summary>
    Enum Status_e
        Keine_Verbindung
        Lade_Sprachen
        Suche_Basisgerät
        Suche_Fahrpult
        Update_Basisgerät
        Update_Fahrpult
        Reanimiere_basisgerät
        Reanimiere_Fahrpult
        DecoderSW_Update
        Decoder_sound_laden
        Frei
    End Enum
    ''' <summary>
    ''' Once a connection is set up, this fires every 2500 ms. Its handler sends the flag query
    ''' frame through Sende.
    ''' </summary>
    Protected WithEvents StillAliveTimer As New Timers.Timer
    Protected WithEvents AskPort30ms As New Timers.Timer
    ''' <summary>
    ''' Mono never raises DataReceived, so there the port is polled instead.
    ''' </summary>
    Private MonoPoll As New Timers.Timer(5)
    ' Taken by Sende and by the busy check of recive_data_handler, which timer threads run at once.
    Private ReadOnly sperre As New Object

    ''' <summary>
    ''' Returns the Integer counter boxed as Object. received_bytes and transmitted_bytes give the
    ''' same values typed as Integer.
    ''' </summary>
    Public ReadOnly Property getTransmittedBytes As Object
        Get
            Return t_bytes
        End Get
    End Property
    Public ReadOnly Property getRecivedBytes As Object
        Get
            Return r_bytes
        End Get
    End Property

    Protected _updateFile As String
    Protected _reanimierenComPort As String
    ''' <summary>
    ''' The value is only stored in the protected field; no member of this class reads _updateFile
    ''' or _reanimierenComPort.
    ''' </summary>
    Public WriteOnly Property UpdateFile As String
        Set(value As String)
            _updateFile = value
        End Set
    End Property
    Public WriteOnly Property Reanimieren_ComPort As String
        Set(value As String)
            _reanimierenComPort = value
        End Set
    End Property
    ''' <summary>
    ''' Polls every 5 ms. recive_data_handler is attached to Elapsed once, however often True is
    ''' set. False stops the timer but does not detach the handler.
    ''' </summary>
    Public Property AskPortin30ms As Boolean
        Get
            Return AskPort30ms.Enabled
        End Get
        Set(value As Boolean)
            ' Setting Enabled already starts or stops the timer. The Start and Stop calls below
            ' repeat that state after the interval and handler are in place.
            AskPort30ms.Enabled = value
            If value Then
                AskPort30ms.Interval = 5
                RemoveHandler AskPort30ms.Elapsed, AddressOf recive_data_handler
                AddHandler AskPort30ms.Elapsed, AddressOf recive_data_handler
                AskPort30ms.Start()
            Else
                AskPort30ms.Stop()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The property is untyped, so the getter returns Enabled as Object and the setter compares
    ''' value with False by conversion.
    ''' </summary>
    Public Property StillAliveMsg()
        Get
            Return StillAliveTimer.Enabled
        End Get
        Set(value)

            If value = False Then
                StillAliveTimer.Enabled = False
            Else
                Dim lastbyte() As Byte = {&H10, 17, 6, 1} '16,17,6,opc=0b000_00001=1=setzen eines bits der deklarierten flags

                ' Encoding uses up one sequence ID. The frame is written straight through
                ' writeData rather than through Sende, so this path does not take sperre.
                lastbyte = encode_short_frame(lastbyte)
                writeData(lastbyte, 0, lastbyte.Length)
                ' The timer's own frame {16, 17, 1, 2} follows one interval after the frame sent
                ' here.
                StillAliveTimer.Enabled = True
            End If
        End Set

    End Property
#Region "Interface Implementation"
    ''' <summary>
    ''' No member here sets this to True, so IsCompleted reads False.
    ''' </summary>
    Private _IsCompleted As Boolean = False
    Public ReadOnly Property IsCompleted As Boolean
        Get
            Return _IsCompleted
        End Get
    End Property


    Public ReadOnly Property GetResult As Basis_alt_c
        Get
            Return Me
        End Get
    End Property

#End Region

    ''' <summary>
    ''' define_crc has to run before any frame is encoded or decoded. The 300 ms ReadTimeout ends a
    ''' silent wait in ReadByte with a TimeoutException, which command_station_equipment_query
    ''' catches and turns into False.
    ''' </summary>
    Public Sub New(Optional ByVal gewünschterTyp As DeviceType = DeviceType.NON)
        MyBase.New()
        define_crc()
        comPort.ReadTimeout = 300
        comPort.WriteTimeout = 500
        comPort.StopBits = IO.Ports.StopBits.One
        comPort.Parity = IO.Ports.Parity.None
        State = Status_e.Keine_Verbindung
        myTyp = gewünschterTyp
    End Sub
    ''' <summary>
    ''' Builds a normal instance, then records a port and a handshake for connect to use in place of
    ''' the probed ones.
    ''' </summary>
    Public Sub New(ByVal forcePort_ As String, Optional ByVal forceHandshake_ As IO.Ports.Handshake = IO.Ports.Handshake.XOnXOff)
        Me.New(DeviceType.NON)
        forceport = forcePort_
        handshaketoForce = forceHandshake_
        ' XOnXOff is the default and marks that no handshake is forced; connect then cycles
        ' through handshake_arr.
        If forceHandshake_ = IO.Ports.Handshake.XOnXOff Then
            forceHandshake = False
        Else
            forceHandshake = True
            forceHandshake = CBool(forceHandshake_)
        End If
    End Sub
    ''' <summary>
    ''' Versucht das Basisgerät des typs GerätTyps zu finden und verbindet sich mit diesem
    ''' </summary>
    Public Overridable Overloads Function connect() As Boolean
        ' Speeds are tried in this order for each port. A device at 38400 answers on the first
        ' pass; one at 1200 answers only after every faster speed on that port.
        Dim speeds As String() = {"38400", "9600", "19200", "4800", "2400", "1200"}

        State = Status_e.Suche_Basisgerät

        Dim fail_portopen_exp_occured As Boolean = False
        ' Closing first gives the probe loop a known starting state; ClosePort also stops
        ' MonoPoll.
        ClosePort()
        'alle halbwegs modernen pc haben als minimum sreiben schnittstellen xon/xoff und Rts Cts
        For Each coms In System.IO.Ports.SerialPort.GetPortNames()

            comPort.PortName = coms
            ' A forced name replaces the enumerated one. The forced port is therefore probed once
            ' per port name the system reports, and not at all when no names are reported.
            If forceport <> "" Then
                comPort.PortName = forceport
            End If
            For Each speed In speeds

                ' The string goes through UInt32 into the untyped BaudRate property, whose setter
                ' converts it to Integer for the port.
                BaudRate = Convert.ToUInt32(speed)

                For Each h As Object In handshake_arr
                    ' When forceHandshake is True, the array entry is overwritten, so every pass
                    ' of this loop uses the forced value.
                    Handshake = CType(h, System.IO.Ports.Handshake)
                    If forceHandshake Then
                        Handshake = handshaketoForce
                    End If

                    Log_c.writeALog(coms.ToString())
                    Log_c.writeALog(speed.ToString())
                    Log_c.writeALog(h.ToString())
                    Log_c.writeALog("")
                    Try


                        If Not comPort.IsOpen Then
                            comPort.Open()
                        End If
                        ' Bytes already waiting are read away, so the reply check below sees only
                        ' what arrives after the probe.
                        If comPort.BytesToRead > 0 Then
                            readExisting()
                        End If

                        If comPort.IsOpen = False Then
                            comPort.Open()
                        End If
                        ' The probe is the ASCII text Z followed by a carriage return, sent three
                        ' times. The base unit counts as found when the reply text contains Z and
                        ' is at least eight characters long.
                        Dim msg() As Byte = {90, 13}
                        writeData(msg, 0, msg.Length)
                        writeData(msg, 0, msg.Length)
                        writeData(msg, 0, msg.Length)
                        ' 21 sleeps of 25 ms give about 525 ms for the reply. With 6 speeds and 2
                        ' handshakes that makes 12 probes, at least about 6.3 s, for each port
                        ' that never answers.
                        For i As Int16 = 0 To 20
                            Threading.Thread.Sleep(25)
                        Next
                        Dim antwort As String = readExisting()
                        ' Like with *Z* matches a Z anywhere in the text. The jump to gefunden
                        ' leaves the port open, with the baud rate and handshake that worked still
                        ' set for the binary query.
                        If antwort Like "*Z*" And antwort.Length >= 8 Then
                            'Basisgerät wurde gefunden 

                            GoTo gefunden
                        End If
                        ' A port that gave no valid reply is closed before the next combination is
                        ' tried.
                        ClosePort()
                    Catch ex As System.UnauthorizedAccessException
                        ' The flag makes the final message name a blocked port instead of
                        ' suggesting to replug the cable.
                        Log_c.writeALog(ex.ToString())
                        fail_portopen_exp_occured = True
                        ClosePort()
                    Catch ex As System.IndexOutOfRangeException
                        Log_c.writeALog(ex.ToString())
                        ClosePort()
                    Catch ex As Exception
                        ' Other exceptions are only logged; this branch does not close the port.
                        Log_c.writeProtokoll(ex.ToString())
                    End Try
                Next
            Next
        Next

        ' Reached only after every combination has failed: the type goes back to NON and the found
        ' event reports False.
        Log_c.writeProtokoll("Konnte das Basisgerät leider nicht finden" + System.Environment.NewLine)
        myTyp = Device_c.DeviceType.NON
        RaiseEvent Basisgerät_gefunden(Me, False)
        If fail_portopen_exp_occured Then
            Log_c.writeProtokoll("Bitte stellen sie sicher das der com port des mx1 nicht von einer anderen anwendung benützt und somit blockiert wird")
        Else
            Log_c.writeProtokoll("Bitte das Kabel kurz ab und an stecken und es erneut versuchen!")
        End If
        Return False
gefunden:
        Log_c.writeProtokoll("Basisgerät gefunden")
        Log_c.writeProtokoll("Port:" + PortName + "    Speed:" & BaudRate)
        Log_c.writeProtokoll(DateTime.Now.ToString())

        ' A text reply alone is not enough. The return value and the found event both depend on
        ' the binary query.
        Dim success As Boolean = False
        success = command_station_equipment_query()
        RaiseEvent Basisgerät_gefunden(Me, success)
        Return success

    End Function
    ''' <summary>
    ''' Lets derived classes raise Basisgerät_gefunden, since Visual Basic allows RaiseEvent only
    ''' inside the declaring class.
    ''' </summary>
    Protected Friend Sub RaiseBasisGefunden(sender As Object, e As Boolean)
        RaiseEvent Basisgerät_gefunden(sender, e)
    End Sub

    ''' <summary>
    ''' Runs three exchanges in a fixed order. First a prebuilt query, whose reply sets the framing
    ''' mode and must pass CRC-8. Then a flag-setting frame, whose reply is thrown away. Last a
    ''' device-info request, decoded as a long frame with CRC-16. Any exception, including a
    ''' ReadByte timeout or a CRC failure thrown below, logs one message and returns False before
    ''' the receive handlers are attached.
    ''' </summary>
    Private Function command_station_equipment_query() As Boolean
        Dim binärquestion As String = "  "
        Dim command_() As Byte


        ' A complete, already framed query that starts with SOH SOH and ends with EOT. It is
        ' written raw, so it skips encode_short_frame and uses up no sequence ID.
        command_ = {1, 1, 0, 0, &H81, &H17, 1, 1, &H10, &H21, 0, &H45, 23}
        '01 01 00 00 81 17 01 01 10 21 00 45 17
        Dim answer_ As Byte() = New Byte(255) {}
        answer_.Initialize()
        Dim counter As Int16 = 0
        Dim lastbyte As Byte
        Dim frame__ As Byte() = New Byte(100) {}
        Try
            ' Reads away leftover text from the probe, so the reply read below starts at a fresh
            ' frame.
            readExisting()
            writeData(command_, 0, command_.Length)
            Threading.Thread.Sleep(500)
            answer_ = New Byte(3) {}
            ' Reads byte by byte until EOT, growing answer_ one element at a time. If the device
            ' stays silent, ReadByte throws after the 300 ms ReadTimeout and the Catch returns
            ' False.
            Do
                lastbyte = ReadByte()
                ReDim Preserve answer_(counter)
                answer_(counter) = lastbyte
                counter += 1
            Loop Until lastbyte = EOT

            If counter = 0 Then
                MsgBox("das MX1 kann kein binäres protokoll bitte updaten")
                GoTo error_
            End If


            ' The third byte, right after SOH SOH, chooses the framing mode for every frame this
            ' instance encodes from now on. It is read before the CRC of the reply is checked.
            If answer_(2) = 128 Then
                neueBinärkommunikation = True
            Else
                neueBinärkommunikation = False
            End If
            Dim success As Boolean
            answer_ = decoding_short_frame(answer_, success)

            If Not success Then
                Throw New Exception("CRC-8 der Antwort")
            End If


            ' Same frame body as the one StillAliveMsg sends. Its reply gets 750 ms and is then
            ' read away unused.
            Dim lastbyte_set() As Byte = {&H10, &H11, 6, 1}
            lastbyte_set = encode_short_frame(lastbyte_set)
            writeData(lastbyte_set, 0, lastbyte_set.Length)
            Threading.Thread.Sleep(750)
            readExisting()

            ' Requests the device information. If fewer than 15 bytes are waiting after 500 ms,
            ' the query counts as no connection and returns False.
            Dim Geräteinfo() As Byte = {&H10, 13, 0}
            Geräteinfo = encode_short_frame(Geräteinfo)
            writeData(Geräteinfo, 0, Geräteinfo.Length)
            Threading.Thread.Sleep(500)
            counter = 0
            frame__.Initialize()

            If BytesToRead < 15 Then
                MsgBox("Verbindung nicht korrekt")
                GoTo error_
            End If

            ' Copies every waiting byte into the 101-byte buffer. A longer reply runs past the
            ' end, and the resulting exception ends in the Catch, which returns False.
            While BytesToRead > 0

                frame__(counter) = ReadByte()
                counter += 1
            End While
            ' Trims the buffer to the bytes read plus one trailing zero element;
            ' decoding_long_frame stops at EOT anyway.
            ReDim Preserve frame__(counter)


            ' decoding_long_frame returns Object, hence the cast. The result is the payload after
            ' the leninfo header bytes, so the indexes below count from the start of the payload.
            frame__ = CType(decoding_long_frame(frame__, success), Byte())
            If Not success Then
                Throw New Exception("CRC-16 der Geräteinfo")
            End If


        Catch ex As Exception
            Log_c.writeProtokoll("Leider können keinen Daten vom MX1 empfangen werden" + Environment.NewLine + " bitte versuchen Sie es erneut oder Reanimieren Sie das MX1!")
            Return False
        End Try

        ' Payload byte 2 is the device code. An unknown code is only logged: myTyp and
        ' myAnzeigeTyp keep their earlier values, and the query still returns True.
        If frame__(2) = 1 Then
            Log_c.writeProtokoll("Es wurde ein MX1 2000 gefunden")
            myTyp = DeviceType.MX1_2000
            myAnzeigeTyp = "MX1 2000"
        ElseIf frame__(2) = 2 Then
            Log_c.writeProtokoll("Es wurde ein MX1 EC gefunden")
            myAnzeigeTyp = "MX1 EC"
            myTyp = DeviceType.MX1EC
        ElseIf frame__(2) = 3 Then
            Log_c.writeProtokoll("Es wurde ein MX31ZL gefunden")
            myAnzeigeTyp = "MX31ZL"
            myTyp = DeviceType.MX31ZLBasis
        Else
            Log_c.writeProtokoll("Typ nicht erkannt!")

        End If
        ' Bytes 7 and 8 are the major and minor software numbers; for example, 3 and 12 are logged
        ' as Sw3.12.
        Log_c.writeALog("Sw" + frame__(7).ToString + "." + frame__(8).ToString)
        Log_c.writeALog("Can" + (frame__(0) * 256 + frame__(1)).ToString)
        mySW_hauprNr = frame__(7)
        mySW_nebenNr = frame__(8)
        ' Byte 0 is the high byte: bytes 1 and 23 give 1 * 256 + 23 = 279.
        myCanNum = frame__(0) * 256 + frame__(1)
        ' The receive handler is attached only now, so it cannot take bytes from replies that the
        ' query reads itself. After this the keep-alive runs every 2500 ms.
        ' A handler attached by an earlier connect is taken off first, so it runs once per event.
        RemoveHandler comPort.DataReceived, AddressOf recive_data_handler
        AddHandler comPort.DataReceived, AddressOf recive_data_handler
        If Type.GetType("Mono.Runtime") IsNot Nothing Then RemoveHandler MonoPoll.Elapsed, AddressOf recive_data_handler : AddHandler MonoPoll.Elapsed, AddressOf recive_data_handler : MonoPoll.Start()
        ' AutoReset keeps its default True, so Elapsed repeats until StillAliveMsg is set to
        ' False.
        StillAliveTimer.Interval = 2500
        StillAliveTimer.Start()
        Return True
error_:
        Return False
    End Function
    ''' <summary>
    ''' Maps each supported device type to one scan byte; any other type throws before anything is
    ''' sent. The frame body &amp;H10, &amp;HE, scan carries command byte 14, the value
    ''' Daten_Auswerten handles as fahrpultsuche.
    ''' </summary>
    Public Overridable Sub sucheGeräte(ByVal GeräteTyp As DeviceType)
        Dim scan As Byte
        Select Case GeräteTyp
            Case DeviceType.MX21 : scan = &H21 '0b0_010_000_1
            Case DeviceType.MXFU : scan = &H22 '0b0_010_001_0
            Case DeviceType.MX31 : scan = &H23 '0b0_010_001_1
            Case DeviceType.MX31ZL : scan = &H24 '0b0_010_010_0
            Case Else : Throw New Exception("Es wurde ein nicht gültiger Typ zum Geräte suchen eingesetzt")
        End Select
        Threading.Thread.Sleep(100)
        Dim suchframe() As Byte = {&H10, &HE, scan}
        Sende(suchframe)
    End Sub

    ''' <summary>
    ''' Base versions of the device-specific operations. Each one returns False and does no work,
    ''' since Return Nothing in a Boolean function gives False. read_all_CV also shows an error box.
    ''' </summary>
    Public Overridable Function UpdateDatenBereitstellen(FW_file As String)
        Return False
    End Function
    Public Overridable Function Reanimieren() As Boolean

        Log_c.writeALog("DANGER not implemented")
        Return Nothing

    End Function
    Public Overridable Function ladeSound(Decoder As Decoder_c) As Boolean

        Return Nothing
    End Function
    Public Overridable Function DecoderSoundVorbereiten_() As Boolean

        Return Nothing
    End Function
    Public Overridable Function LoadCode(CV260 As Byte, CV261 As Byte, CV262 As Byte, CV263 As Byte) As Boolean
        Return Nothing

    End Function

    Public Overridable Function read_all_CV(ByRef decoder As Decoder_c) As Boolean
        MsgBox("Error", MsgBoxStyle.Critical)
        Return Nothing
    End Function

    ''' <summary>
    ''' The WithEvents Handles clause raises this on a thread-pool thread. Because it goes through
    ''' Sende, it waits for sperre while another send or the busy check holds the lock.
    ''' </summary>
    Private Sub StillAliveTimer_() Handles StillAliveTimer.Elapsed
        Dim lastbyte() As Byte = {16, 17, &H1, &H2} '01000001=1=abfragen der flags
        Sende(lastbyte)
    End Sub

    ''' <summary>
    ''' SerialPort refuses a new name while the port is open, so the port has to be closed before
    ''' the name changes.
    ''' </summary>
    Public Property PortName() As String Implements I_sende.PortName
        Get
            Return comPort.PortName

        End Get
        Set(val As String)
            comPort.PortName = val
        End Set
    End Property
    Public Property State() As Status_e
        Get
            Return state_
        End Get
        Set(ByVal value As Status_e)
            state_ = value
        End Set
    End Property

    ''' <summary>
    ''' The property is untyped: the getter returns the Integer boxed as Object, and the setter
    ''' converts any value with CInt.
    ''' </summary>
    Public Property BaudRate
        Get
            Return comPort.BaudRate
        End Get
        Set(valu)
            comPort.BaudRate = CInt(valu)
        End Set
    End Property

    ReadOnly Property isOpen As Boolean Implements I_sende.isOpen
        Get
            Return comPort.IsOpen()
        End Get
    End Property
    ''' <summary>
    ''' Exit Property in a Get returns the default 0, so a failing port reads as nothing waiting.
    ''' command_station_equipment_query then reports that the connection is not correct.
    ''' </summary>
    ReadOnly Property BytesToRead() As Integer
        Get
            Dim r As Integer
            Try
                r = comPort.BytesToRead
            Catch ex As Exception
                Exit Property
            End Try
            Return r

        End Get
    End Property
    Property Handshake As System.IO.Ports.Handshake
        Get
            Return comPort.Handshake()
        End Get
        Set(ByVal value As IO.Ports.Handshake)
            comPort.Handshake = value
        End Set
    End Property
    Property RtsEnable As Boolean
        Get
            Return comPort.RtsEnable()
        End Get
        Set(value As Boolean)
            comPort.RtsEnable = value
        End Set
    End Property
    ReadOnly Property received_bytes() As Integer
        Get
            Return r_bytes
        End Get
    End Property
    ReadOnly Property transmitted_bytes() As Integer
        Get
            Return t_bytes
        End Get
    End Property

    ''' <summary>
    ''' Reopens with the baud rate and handshake already set, and forces 8 data bits, one stop bit
    ''' and no parity. Any failure returns False instead of throwing.
    ''' </summary>
    Public Function OpenPort() As Boolean
        Try
            If comPort.IsOpen Then
                comPort.Close()
            End If
            comPort.DataBits = 8
            comPort.StopBits = System.IO.Ports.StopBits.One
            comPort.Parity = IO.Ports.Parity.None
            comPort.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' During sound loading, the text DECUP_AUS with a carriage return is sent before closing, and
    ''' 15 ms pass before the buffers are dropped. Each step has its own Try, so one failure does
    ''' not skip the rest. The port is disposed at the end.
    ''' </summary>
    Public Sub ClosePort()
        If State = Status_e.Decoder_sound_laden Then
            Dim dup_end As String = "DECUP_AUS" + Chr(13)
            writeTXT(dup_end)
        End If
        Threading.Thread.Sleep(15)
        MonoPoll.Stop()

        Try
            comPort.DiscardInBuffer()
        Catch ex As Exception

        End Try
        Try
            comPort.DiscardOutBuffer()
        Catch ex As Exception

        End Try
        Try
            comPort.Close()
        Catch ex As Exception

        End Try
        Try
            comPort.Dispose()
        Catch ex As Exception

        End Try
        Log_c.writeALog("Port geschlossen Function:ClosePort File:Basis_alt.vb")
    End Sub
    ''' <summary>
    ''' Unlike ClosePort, this catches nothing, so calling it on a closed port lets the SerialPort
    ''' exception reach the caller.
    ''' </summary>
    Public Sub DiscardInBuffer()
        comPort.DiscardInBuffer()
    End Sub

    Private Sub AddtoTransmitted(ByVal int As Integer)
        t_bytes += int
    End Sub
    Public Sub Sende(NutzDataK() As Byte)
        ' The keep-alive timer and the receive thread share the sequence ID and the port.
        SyncLock sperre
            ' Encoding inside the lock keeps the order of IDs the same as the order of frames on
            ' the wire.
            Dim NutzData As Byte() = encode_short_frame(NutzDataK)
            writeData(NutzData)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Builds an acknowledgement for a decoded short frame, whose byte 0 is the sender's ID. Byte 1
    ''' has bits &amp;H80 and &amp;H10 cleared and &amp;H50 set: 32 (&amp;H20) becomes &amp;H70 =
    ''' 112, while 0 and 64 both become &amp;H50 = 80. The command byte and the sender's ID follow,
    ''' and Sende puts this instance's own ID in front.
    ''' </summary>
    Public Sub sende_ak_Ebene1(dataframe)
        Dim absenderID As Byte = dataframe(0)

        Dim akframe() As Byte = {(dataframe(1) And &H6F) Or &H50, dataframe(2), absenderID}
        Sende(akframe)
    End Sub

    ''' <summary>
    ''' The byte-array and single-byte overloads write only while the port is open. They add to
    ''' t_bytes, pass the sent bytes to the DataPool_c sniffer and swallow any exception, so a
    ''' failed write goes unnoticed by the caller.
    ''' </summary>
    Public Sub writeData(Data() As Byte, offset As Integer, Lenght As Integer)
        Try
            If comPort.IsOpen Then
                comPort.Write(Data, offset, Lenght)
                AddtoTransmitted(Data.Length)
                DataPool_c.GetInstance.sniff(Data, DataPool_c.in_out_e.schreiben)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub writeData(ByVal Data() As Byte)
        Try

            If comPort.IsOpen Then
                comPort.Write(Data, 0, Data.Length)
                AddtoTransmitted(Data.Length)
                DataPool_c.GetInstance.sniff(Data, DataPool_c.in_out_e.schreiben)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub writeData(ByVal Data As Byte)
        Dim databyte() As Byte = {Data}
        Try

            If comPort.IsOpen Then
                comPort.Write(databyte, 0, 1)
                AddtoTransmitted(1)
                DataPool_c.GetInstance.sniff(databyte, DataPool_c.in_out_e.schreiben)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes whether or not the port is open and passes nothing to the sniffer. Errors, including
    ''' those from a closed port, are swallowed.
    ''' </summary>
    Public Sub writetimeoutmsg(ByVal Data() As Byte, offset As Integer, Lenght As Integer)
        Try
            comPort.Write(Data, offset, Lenght)
            AddtoTransmitted(Data.Length)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' A closed port is opened here before writing. In that branch the bytes are not counted, and
    ''' exceptions reach the caller.
    ''' </summary>
    Public Sub writeData(ByVal msg As String)
        If comPort.IsOpen Then
            Try
                comPort.Write(msg, 0, msg.Length)
                AddtoTransmitted(msg.Length)

            Catch ex As Exception

            End Try
        Else
            comPort.Open()
            comPort.Write(msg, 0, msg.Length)

        End If
    End Sub
    ''' <summary>
    ''' Write(String) encodes with the port's Encoding. The count adds characters, not encoded
    ''' bytes, and nothing is sniffed.
    ''' </summary>
    Public Sub writeTXT(ByVal msg As String)
        Try

            comPort.Write(msg)

            AddtoTransmitted(msg.Length)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The byte is counted before it is read, so a read that times out after the 300 ms ReadTimeout
    ''' is still counted. The TimeoutException goes to the caller.
    ''' </summary>
    Function ReadByte() As Byte
        AddtoRecived(1)
        Dim b As Byte = comPort.ReadByte()
        DataPool_c.GetInstance.sniff({b}, DataPool_c.in_out_e.lesen)
        Return b
    End Function


    ''' <summary>
    ''' Returns an empty string on any error. The sniffed bytes are rebuilt from the text with the
    ''' port's Encoding, not taken from the wire.
    ''' </summary>
    Public Function readExisting() As String
        Dim x As String = ""

        Try
            x = comPort.ReadExisting()
            AddtoRecived(x.Length)
            If x <> "" Then DataPool_c.GetInstance.sniff(comPort.Encoding.GetBytes(x), DataPool_c.in_out_e.lesen)
        Catch ex As Exception

        End Try
        Return x
    End Function
    ''' <summary>
    ''' Has no parameters, so relaxed delegates can attach it to both DataReceived and
    ''' Timer.Elapsed. The two early exits run before the busy check: nothing happens while
    ''' DataRecive_Handler is False or while fewer than five bytes are waiting.
    ''' </summary>
    Friend Overridable Sub recive_data_handler()


        If Not DataRecive_Handler Then Exit Sub
        If comPort.BytesToRead < 5 Then Exit Sub

        ' Static inside an instance method, so each instance has one flag, shared by every thread
        ' that calls in. A second caller that finds it True leaves at once, and the waiting bytes
        ' stay for the call already running.
        Static process As Boolean = False

        Dim daten As Byte
        Dim index As Integer

        SyncLock sperre
            If process Then Exit Sub
            process = True
        End SyncLock
        daten = 0

        Static frame_() As Byte
        frame_ = New Byte(100) {}
        frame_.Initialize()
        Dim frameindex As Integer = 0
        index += 1
        ' Reads from comPort directly rather than through ReadByte, so these bytes are counted in
        ' Daten_Auswerten and sniffed once as a whole frame. A first byte other than SOH, or an
        ' SOH not followed by a second SOH, is consumed and dropped, and the call ends.
        daten = comPort.ReadByte()


        ' Example: incoming bytes 1, 1, 5, 16, 48, 2, 9, 23, with 9 in the CRC position, give
        ' frame_ = 1, 1, 5, 16, 48, 2, 9, 23. DLE pairs stay escaped here; the decoders undo them.
        If daten = SOH Then
            frame_(0) = daten
            daten = comPort.ReadByte()
            If daten = SOH Then
                frame_(1) = daten
                frameindex = 2
                index = 0
                Do

                    ' While no byte is waiting, it polls every 15 ms and adds 50 ms per poll once
                    ' more than three empty polls have passed in a row. After 20 empty polls in a
                    ' row, about 1.2 s, the unfinished frame is dropped.
                    If comPort.BytesToRead = 0 Then
                        Threading.Thread.Sleep(15)
                        index += 1
                        If index > 20 Then
                            process = False
                            Exit Sub
                        End If
                        If index > 3 Then
                            Threading.Thread.Sleep(50)
                        ElseIf index > 7 Then
                            Threading.Thread.Sleep(150)
                            index = 0


                        End If


                    Else


                        daten = comPort.ReadByte()

                        ' EOT ends the loop without being stored here; the line after the loop
                        ' stores it at frameindex.
                        If daten = EOT Then
                            Exit Do
                        End If
                        frame_(frameindex) = daten
                        frameindex += 1
                    End If

                Loop

                ' daten still holds EOT, so the frame keeps its end marker. ReDim then cuts frame_
                ' to end exactly at that marker, which decoding_short_frame relies on to find the
                ' CRC at Length - 2.
                frame_(frameindex) = daten
                index = 0

                ReDim Preserve frame_(frameindex)
                If frame_(frameindex) <> EOT Then
                    If Debugger.IsAttached Then Stop
                End If

                ' The whole raw frame is sniffed once here; Daten_Auswerten then adds its length
                ' to r_bytes.
                DataPool_c.GetInstance.sniff(frame_, DataPool_c.in_out_e.lesen)
                Daten_Auswerten(frame_)
                Static lastframe As Byte()
                lastframe = New Byte(30) {}
                lastframe = frame_
            End If
        End If
        process = False
    End Sub

    ''' <summary>
    ''' Every frame is first decoded as short. Example: SOH SOH ID a b CRC EOT decodes to ID, a, b,
    ''' which is three bytes.
    ''' </summary>
    Private Sub Daten_Auswerten(ByVal data() As Byte)
        AddtoRecived(data.Length)


        '02 05 0F 03 03 36 1A  ,,,, sollte 02 05 0f 03 03 36 17
        Dim dataframe As Byte() = decoding_short_frame(data)

        ' A result under 14 bytes is dispatched as a short frame. Anything longer is decoded again
        ' from the raw bytes as a long frame. The short decode above requests no CRC result, so
        ' short frames are dispatched whatever their CRC.
        If dataframe.Length < 14 Then


            ' Byte 0 is the sender's ID. Byte 1 is matched first and byte 2 within it, and
            ' sende_ak_Ebene1 answers with byte 1 remapped as described there.
            Select Case dataframe(1)
                Case 0
                    Select Case dataframe(2)

                        Case 0
                            sende_ak_Ebene1(dataframe)

                        Case 1
                            ' kann bearbeitet werden
                            If Debugger.IsAttached Then Stop
                        Case Else

                            sende_ak_Ebene1(dataframe)

                            If Debugger.IsAttached Then Stop 'es kommt fehler
                    End Select
                Case 64
                    Select Case dataframe(2)
                        Case 0
                            sende_ak_Ebene1(dataframe)
                        Case 3 To 6 'diags
                            If Debugger.IsAttached Then Stop
                        Case 7
                            If Debugger.IsAttached Then Stop
                        Case 8
                            If Debugger.IsAttached Then Stop
                        Case 9
                            If Debugger.IsAttached Then Stop
                        Case 10 'decoder sw update request
                            If Debugger.IsAttached Then Stop
                        Case 11
                            If Debugger.IsAttached Then Stop
                        Case 12
                            If Debugger.IsAttached Then Stop

                        Case 14 'log msgs
                        Case 15

                        Case 21

                        Case 17


                        Case Else
                            If Debugger.IsAttached Then Stop
                    End Select
                Case 32
                    Select Case dataframe(2)
                        ' A search report is acknowledged first. Only CAN address 254 in byte 6
                        ' raises suche_fahrpult; any other address returns right after the
                        ' acknowledgement.
                        Case 14   'fahrpultsuche
                            sende_ak_Ebene1(dataframe)
                            Dim canadr As Byte = dataframe(6)
                            Log_c.writeALog("CAN Adresse:" + canadr.ToString())
                            If canadr <> 254 Then
                                Exit Sub
                            End If
                            RaiseEvent suche_fahrpult()
                            Log_c.writeALog("Suchen nach Fahrpulten abgeschlossen")

                        Case 15
                            ' Acknowledged, then passed on whole, sender ID at index 0 included,
                            ' to GerätDataIncoming.
                            sende_ak_Ebene1(dataframe)
                            RaiseEvent GerätDataIncoming(dataframe)
                        Case Else
                            If Debugger.IsAttached Then Stop
                    End Select
                Case 160
                    If Debugger.IsAttached Then Stop
            End Select
        Else

            Dim crc As Boolean
            dataframe = decoding_long_frame(data, crc)
            ' A long frame whose CRC-16 does not match is dropped.
            If Not crc Then Exit Sub

            ' The dispatch reads data(4) from the raw frame, where SOH SOH sit at 0 and 1, not
            ' from the decoded payload. Every report raises Fahrpult_gefunden with the payload;
            ' address 254, in payload byte 2, also ends the search.
            Select Case data(4)
                Case 14   'fahrpultsuche
                    Dim canadr As Byte = dataframe(2)
                    Log_c.writeALog("CAN Adresse:" + canadr.ToString())
                    If canadr <> 254 Then
                        RaiseEvent Fahrpult_gefunden(dataframe)
                    Else
                        RaiseEvent Fahrpult_gefunden(dataframe)

                        Log_c.writeProtokoll("Suchen nach Fahrpult abgeschlossen")
                        RaiseEvent suche_fahrpult()
                    End If
            End Select
        End If
    End Sub
    Private Sub AddtoRecived(ByVal int As Integer)
        r_bytes += int
    End Sub

    Friend Function encoding_long_frame(ByVal xx() As Byte)

        AddtoTransmitted(xx.Length)

        Return "fail"
    End Function

    ''' <summary>
    ''' Unescapes the raw frame from index 2 up to EOT, takes the last two bytes as the received CRC
    ''' high and low, and runs the table CRC over every byte before them. leninfo, the low four bits
    ''' of raw byte 5, is the number of leading bytes left out of the result. Example: 12 unescaped
    ''' bytes before the CRC and leninfo 5 return the 7 bytes at positions 5 to 11.
    ''' </summary>
    Friend Function decoding_long_frame(ByVal frame() As Byte, Optional ByRef crc As Boolean = True)
        Dim CRC16_Hi_wert As Byte
        Dim CRC16_Lo_wert As Byte
        Dim CRC16_Lo_check As Byte
        Dim CRC16_Hi_check As Byte
        Dim daten() As Byte = New Byte(frame.Length) {}
        daten.Initialize()
        Dim index As Int16 = 0
        Dim leninfo As Byte = &HF 'bit 0-3 (0b 0000 1111 = 15)

        leninfo = leninfo And frame(5)


        For i As Int16 = 2 To frame.Length
            Dim daten_ As Byte = frame(i)
            If daten_ = DLE Then
                daten(index) = &H20 Xor frame(i + 1)
                i += 1
            ElseIf daten_ = EOT Then
                Exit For

            Else
                daten(index) = frame(i)
            End If
            index += 1
        Next
        ReDim Preserve daten(index - 1)
        CRC16_Hi_check = daten(index - 2)
        CRC16_Lo_check = daten(index - 1)
        ReDim Preserve daten(index - 3)

        ' The high and low byte of the running 16-bit CRC both start at 255 and are compared with
        ' the received high and low bytes below.
        CRC16_Hi_wert = 255
        CRC16_Lo_wert = 255


        ' For each byte, XOR with the high byte gives the table index. The new high byte is
        ' CRC16_Hi at that index XOR the old low byte, and the new low byte is CRC16_Lo at that
        ' index. Assigning byte_ changes only the loop variable, not daten.
        For Each byte_ In daten
            byte_ = byte_ Xor CRC16_Hi_wert

            CRC16_Hi_wert = CRC16_Hi(byte_) Xor CRC16_Lo_wert
            CRC16_Lo_wert = CRC16_Lo(byte_)
        Next

        If CRC16_Hi_check = CRC16_Hi_wert And CRC16_Lo_check = CRC16_Lo_wert Then
            crc = True
        Else
            crc = False
        End If
        ' The payload is returned even when the CRC fails. Callers read crc, as Daten_Auswerten
        ' and command_station_equipment_query do.
        Dim frame_ReadData(daten.Length - leninfo - 1) As Byte
        For i As Int16 = leninfo To daten.Length - 1
            frame_ReadData(i - leninfo) = daten(i)
        Next
        Return frame_ReadData


    End Function
    ''' <summary>
    ''' Builds SOH SOH, then the ID and payload, then their CRC-8, then EOT. The CRC runs over the
    ''' unescaped bytes, starting at 255 and stepping as table(CRC XOR byte). Example with ID 5 and
    ''' payload &amp;H10, 17, 6, 1: the bytes 5, 16, 17, 6, 1 are checked, and 16 is DLE, so the
    ''' frame is 1, 1, 5, 16, 48, 17, 6, 1, then the CRC, then 23.
    ''' </summary>
    Friend Function encode_short_frame(ByRef Nutzdaten() As Byte)

        Dim CRC_ As Byte
        Dim index As Int16
        ' 256 slots. With every byte escaped, a payload of n bytes needs 2 + 2 × (n + 2) + 1
        ' slots, so payloads of up to 124 bytes always fit.
        Dim frame_(255) As Byte
        frame_.Initialize()
        CRC_ = 255

        Dim daten_(Nutzdaten.Length) As Byte


        daten_(0) = ID

        For index = 0 To daten_.Length - 2
            daten_(index + 1) = Nutzdaten(index)
        Next

        ReDim Preserve daten_(index)

        frame_(0) = SOH
        frame_(1) = SOH
        Dim indexS As Int16 = 2

        For index = 0 To daten_.Length - 1

            Dim byte_ As Byte
            byte_ = daten_(index)
            CRC_ = crc8_arr_wert(CRC_ Xor byte_)
            ' The new mode escapes only SOH, EOT and DLE; the old mode also escapes STX and ETX.
            If neueBinärkommunikation Then
                If byte_ = SOH Or byte_ = EOT Or byte_ = DLE Then
                    frame_(indexS) = DLE
                    indexS += 1
                    frame_(indexS) = byte_ Xor 32
                    indexS += 1
                Else
                    frame_(indexS) = byte_
                    indexS += 1
                End If
            Else
                If byte_ = SOH Or byte_ = STX Or byte_ = EOT Or byte_ = DLE Or byte_ = ETX Then
                    frame_(indexS) = DLE
                    indexS += 1
                    frame_(indexS) = byte_ Xor 32
                    indexS += 1

                Else
                    frame_(indexS) = byte_
                    indexS += 1

                End If
            End If

        Next

        ' The CRC byte is escaped with the short set in both modes.
        If CRC_ = SOH Or CRC_ = EOT Or CRC_ = DLE Then
            frame_(indexS) = DLE
            indexS += 1
            frame_(indexS) = CRC_ Xor 32
            indexS += 1
        Else
            frame_(indexS) = CRC_
            indexS += 1
        End If


        frame_(indexS) = EOT
        ReDim Preserve frame_(indexS)
        ' ID is a per-frame sequence byte that wraps from 255 to 0. It advances after the frame is
        ' built, so every call uses up one value. The bytes are counted when they are written.
        If ID = &HFF Then
            ID = 0
        Else
            ID += 1
        End If

        Return frame_
    End Function
    ''' <summary>
    ''' Unescapes up to and including EOT, then runs CRC-8 over the bytes between SOH SOH and the
    ''' last two (CRC and EOT), and returns those middle bytes, sender ID first. The check compares
    ''' against raw frame(Length - 2), so the raw array has to end with EOT directly after an
    ''' unescaped CRC. Example: 1, 1, 5, 2, 9, C, 23 returns 5, 2, 9.
    ''' </summary>
    Friend Function decoding_short_frame(ByVal frame() As Byte, Optional ByRef crc As Boolean = True) As Byte()
        Dim index As Int16
        Dim count As Int16 = 0
        Dim CRC_ As Byte


        CRC_ = 255

        ' Unescaping never makes a frame longer, so the raw length is enough.
        Dim daten_(frame.Length - 1) As Byte
        Dim nutzdaten_(frame.Length - 1) As Byte
        daten_.Initialize()
        nutzdaten_.Initialize()

        For index = 0 To frame.Length - 1
            Dim byte_ = frame(index)

            If byte_ = DLE Then
                daten_(count) = CByte(32 Xor frame(index + 1))
                index += 1

                count += 1
            Else
                daten_(count) = byte_
                count += 1
            End If

            If byte_ = EOT Then
                Exit For
            End If
        Next
        ReDim Preserve daten_(count - 1)

        'abzug für den eot und crc
        For index = 2 To daten_.Length - 3
            Dim byte_ = daten_(index)
            CRC_ = crc8_arr_wert(CRC_ Xor byte_)
            nutzdaten_(index - 2) = daten_(index)

        Next
        ReDim Preserve nutzdaten_(index - 3)


        If CRC_ = frame(frame.Length - 2) Then
            crc = True
        Else
            crc = False
            ' On a mismatch the bytes are still returned; only crc tells the caller.
            Return nutzdaten_
        End If
        Return nutzdaten_

    End Function

    ''' <summary>
    ''' Fills the three lookup tables that encode_short_frame, decoding_short_frame and
    ''' decoding_long_frame read. Those methods only look values up and compute no table entries, so
    ''' any changed entry changes every check result that uses it.
    ''' </summary>
    Private Sub define_crc()

        '//crc8
        crc8_arr_wert(0) = 0
        crc8_arr_wert(1) = 94
        crc8_arr_wert(2) = 188
        crc8_arr_wert(3) = 226
        crc8_arr_wert(4) = 97
        crc8_arr_wert(5) = 63
        crc8_arr_wert(6) = 221
        crc8_arr_wert(7) = 131
        crc8_arr_wert(8) = 194
        crc8_arr_wert(9) = 156
        crc8_arr_wert(10) = 126
        crc8_arr_wert(11) = 32
        crc8_arr_wert(12) = 163
        crc8_arr_wert(13) = 253
        crc8_arr_wert(14) = 31
        crc8_arr_wert(15) = 65
        crc8_arr_wert(16) = 157
        crc8_arr_wert(17) = 195
        crc8_arr_wert(18) = 33
        crc8_arr_wert(19) = 127
        crc8_arr_wert(20) = 252
        crc8_arr_wert(21) = 162
        crc8_arr_wert(22) = 64
        crc8_arr_wert(23) = 30
        crc8_arr_wert(24) = 95
        crc8_arr_wert(25) = 1
        crc8_arr_wert(26) = 227
        crc8_arr_wert(27) = 189
        crc8_arr_wert(28) = 62
        crc8_arr_wert(29) = 96
        crc8_arr_wert(30) = 130
        crc8_arr_wert(31) = 220
        crc8_arr_wert(32) = 35
        crc8_arr_wert(33) = 125
        crc8_arr_wert(34) = 159
        crc8_arr_wert(35) = 193
        crc8_arr_wert(36) = 66
        crc8_arr_wert(37) = 28
        crc8_arr_wert(38) = 254
        crc8_arr_wert(39) = 160
        crc8_arr_wert(40) = 225
        crc8_arr_wert(41) = 191
        crc8_arr_wert(42) = 93
        crc8_arr_wert(43) = 3
        crc8_arr_wert(44) = 128
        crc8_arr_wert(45) = 222
        crc8_arr_wert(46) = 60
        crc8_arr_wert(47) = 98
        crc8_arr_wert(48) = 190
        crc8_arr_wert(49) = 224
        crc8_arr_wert(50) = 2
        crc8_arr_wert(51) = 92
        crc8_arr_wert(52) = 223
        crc8_arr_wert(53) = 129
        crc8_arr_wert(54) = 99
        crc8_arr_wert(55) = 61
        crc8_arr_wert(56) = 124
        crc8_arr_wert(57) = 34
        crc8_arr_wert(58) = 192
        crc8_arr_wert(59) = 158
        crc8_arr_wert(60) = 29
        crc8_arr_wert(61) = 67
        crc8_arr_wert(62) = 161
        crc8_arr_wert(63) = 255
        crc8_arr_wert(64) = 70
        crc8_arr_wert(65) = 24
        crc8_arr_wert(66) = 250
        crc8_arr_wert(67) = 164
        crc8_arr_wert(68) = 39
        crc8_arr_wert(69) = 121
        crc8_arr_wert(70) = 155
        crc8_arr_wert(71) = 197
        crc8_arr_wert(72) = 132
        crc8_arr_wert(73) = 218
        crc8_arr_wert(74) = 56
        crc8_arr_wert(75) = 102
        crc8_arr_wert(76) = 229
        crc8_arr_wert(77) = 187
        crc8_arr_wert(78) = 89
        crc8_arr_wert(79) = 7
        crc8_arr_wert(80) = 219
        crc8_arr_wert(81) = 133
        crc8_arr_wert(82) = 103
        crc8_arr_wert(83) = 57
        crc8_arr_wert(84) = 186
        crc8_arr_wert(85) = 228
        crc8_arr_wert(86) = 6
        crc8_arr_wert(87) = 88
        crc8_arr_wert(88) = 25
        crc8_arr_wert(89) = 71
        crc8_arr_wert(90) = 165
        crc8_arr_wert(91) = 251
        crc8_arr_wert(92) = 120
        crc8_arr_wert(93) = 38
        crc8_arr_wert(94) = 196
        crc8_arr_wert(95) = 154
        crc8_arr_wert(96) = 101
        crc8_arr_wert(97) = 59
        crc8_arr_wert(98) = 217
        crc8_arr_wert(99) = 135
        crc8_arr_wert(100) = 4
        crc8_arr_wert(101) = 90
        crc8_arr_wert(102) = 184
        crc8_arr_wert(103) = 230
        crc8_arr_wert(104) = 167
        crc8_arr_wert(105) = 249
        crc8_arr_wert(106) = 27
        crc8_arr_wert(107) = 69
        crc8_arr_wert(108) = 198
        crc8_arr_wert(109) = 152
        crc8_arr_wert(110) = 122
        crc8_arr_wert(111) = 36
        crc8_arr_wert(112) = 248
        crc8_arr_wert(113) = 166
        crc8_arr_wert(114) = 68
        crc8_arr_wert(115) = 26
        crc8_arr_wert(116) = 153
        crc8_arr_wert(117) = 199
        crc8_arr_wert(118) = 37
        crc8_arr_wert(119) = 123
        crc8_arr_wert(120) = 58
        crc8_arr_wert(121) = 100
        crc8_arr_wert(122) = 134
        crc8_arr_wert(123) = 216
        crc8_arr_wert(124) = 91
        crc8_arr_wert(125) = 5
        crc8_arr_wert(126) = 231
        crc8_arr_wert(127) = 185
        crc8_arr_wert(128) = 140
        crc8_arr_wert(129) = 210
        crc8_arr_wert(130) = 48
        crc8_arr_wert(131) = 110
        crc8_arr_wert(132) = 237
        crc8_arr_wert(133) = 179
        crc8_arr_wert(134) = 81
        crc8_arr_wert(135) = 15
        crc8_arr_wert(136) = 78
        crc8_arr_wert(137) = 16
        crc8_arr_wert(138) = 242
        crc8_arr_wert(139) = 172
        crc8_arr_wert(140) = 47
        crc8_arr_wert(141) = 113
        crc8_arr_wert(142) = 147
        crc8_arr_wert(143) = 205
        crc8_arr_wert(144) = 17
        crc8_arr_wert(145) = 79
        crc8_arr_wert(146) = 173
        crc8_arr_wert(147) = 243
        crc8_arr_wert(148) = 112
        crc8_arr_wert(149) = 46
        crc8_arr_wert(150) = 204
        crc8_arr_wert(151) = 146
        crc8_arr_wert(152) = 211
        crc8_arr_wert(153) = 141
        crc8_arr_wert(154) = 111
        crc8_arr_wert(155) = 49
        crc8_arr_wert(156) = 178
        crc8_arr_wert(157) = 236
        crc8_arr_wert(158) = 14
        crc8_arr_wert(159) = 80
        crc8_arr_wert(160) = 175
        crc8_arr_wert(161) = 241
        crc8_arr_wert(162) = 19
        crc8_arr_wert(163) = 77
        crc8_arr_wert(164) = 206
        crc8_arr_wert(165) = 144
        crc8_arr_wert(166) = 114
        crc8_arr_wert(167) = 44
        crc8_arr_wert(168) = 109
        crc8_arr_wert(169) = 51
        crc8_arr_wert(170) = 209
        crc8_arr_wert(171) = 143
        crc8_arr_wert(172) = 12
        crc8_arr_wert(173) = 82
        crc8_arr_wert(174) = 176
        crc8_arr_wert(175) = 238
        crc8_arr_wert(176) = 50
        crc8_arr_wert(177) = 108
        crc8_arr_wert(178) = 142
        crc8_arr_wert(179) = 208
        crc8_arr_wert(180) = 83
        crc8_arr_wert(181) = 13
        crc8_arr_wert(182) = 239
        crc8_arr_wert(183) = 177
        crc8_arr_wert(184) = 240
        crc8_arr_wert(185) = 174
        crc8_arr_wert(186) = 76
        crc8_arr_wert(187) = 18
        crc8_arr_wert(188) = 145
        crc8_arr_wert(189) = 207
        crc8_arr_wert(190) = 45
        crc8_arr_wert(191) = 115
        crc8_arr_wert(192) = 202
        crc8_arr_wert(193) = 148
        crc8_arr_wert(194) = 118
        crc8_arr_wert(195) = 40
        crc8_arr_wert(196) = 171
        crc8_arr_wert(197) = 245
        crc8_arr_wert(198) = 23
        crc8_arr_wert(199) = 73
        crc8_arr_wert(200) = 8
        crc8_arr_wert(201) = 86
        crc8_arr_wert(202) = 180
        crc8_arr_wert(203) = 234
        crc8_arr_wert(204) = 105
        crc8_arr_wert(205) = 55
        crc8_arr_wert(206) = 213
        crc8_arr_wert(207) = 139
        crc8_arr_wert(208) = 87
        crc8_arr_wert(209) = 9
        crc8_arr_wert(210) = 235
        crc8_arr_wert(211) = 181
        crc8_arr_wert(212) = 54
        crc8_arr_wert(213) = 104
        crc8_arr_wert(214) = 138
        crc8_arr_wert(215) = 212
        crc8_arr_wert(216) = 149
        crc8_arr_wert(217) = 203
        crc8_arr_wert(218) = 41
        crc8_arr_wert(219) = 119
        crc8_arr_wert(220) = 244
        crc8_arr_wert(221) = 170
        crc8_arr_wert(222) = 72
        crc8_arr_wert(223) = 22
        crc8_arr_wert(224) = 233
        crc8_arr_wert(225) = 183
        crc8_arr_wert(226) = 85
        crc8_arr_wert(227) = 11
        crc8_arr_wert(228) = 136
        crc8_arr_wert(229) = 214
        crc8_arr_wert(230) = 52
        crc8_arr_wert(231) = 106
        crc8_arr_wert(232) = 43
        crc8_arr_wert(233) = 117
        crc8_arr_wert(234) = 151
        crc8_arr_wert(235) = 201
        crc8_arr_wert(236) = 74
        crc8_arr_wert(237) = 20
        crc8_arr_wert(238) = 246
        crc8_arr_wert(239) = 168
        crc8_arr_wert(240) = 116
        crc8_arr_wert(241) = 42
        crc8_arr_wert(242) = 200
        crc8_arr_wert(243) = 150
        crc8_arr_wert(244) = 21
        crc8_arr_wert(245) = 75
        crc8_arr_wert(246) = 169
        crc8_arr_wert(247) = 247
        crc8_arr_wert(248) = 182
        crc8_arr_wert(249) = 232
        crc8_arr_wert(250) = 10
        crc8_arr_wert(251) = 84
        crc8_arr_wert(252) = 215
        crc8_arr_wert(253) = 137
        crc8_arr_wert(254) = 107
        crc8_arr_wert(255) = 53

        '//CRC16_Hi
        CRC16_Hi(0) = 0
        ' Paired with CRC16_Lo: decoding_long_frame indexes both with the same byte on each step.
        CRC16_Hi(1) = 16
        CRC16_Hi(2) = 32
        CRC16_Hi(3) = 48
        CRC16_Hi(4) = 64
        CRC16_Hi(5) = 80
        CRC16_Hi(6) = 96
        CRC16_Hi(7) = 112
        CRC16_Hi(8) = 129
        CRC16_Hi(9) = 145
        CRC16_Hi(10) = 161
        CRC16_Hi(11) = 177
        CRC16_Hi(12) = 193
        CRC16_Hi(13) = 209
        CRC16_Hi(14) = 225
        CRC16_Hi(15) = 241
        CRC16_Hi(16) = 18
        CRC16_Hi(17) = 2
        CRC16_Hi(18) = 50
        CRC16_Hi(19) = 34
        CRC16_Hi(20) = 82
        CRC16_Hi(21) = 66
        CRC16_Hi(22) = 114
        CRC16_Hi(23) = 98
        CRC16_Hi(24) = 147
        CRC16_Hi(25) = 131
        CRC16_Hi(26) = 179
        CRC16_Hi(27) = 163
        CRC16_Hi(28) = 211
        CRC16_Hi(29) = 195
        CRC16_Hi(30) = 243
        CRC16_Hi(31) = 227
        CRC16_Hi(32) = 36
        CRC16_Hi(33) = 52
        CRC16_Hi(34) = 4
        CRC16_Hi(35) = 20
        CRC16_Hi(36) = 100
        CRC16_Hi(37) = 116
        CRC16_Hi(38) = 68
        CRC16_Hi(39) = 84
        CRC16_Hi(40) = 165
        CRC16_Hi(41) = 181
        CRC16_Hi(42) = 133
        CRC16_Hi(43) = 149
        CRC16_Hi(44) = 229
        CRC16_Hi(45) = 245
        CRC16_Hi(46) = 197
        CRC16_Hi(47) = 213
        CRC16_Hi(48) = 54
        CRC16_Hi(49) = 38
        CRC16_Hi(50) = 22
        CRC16_Hi(51) = 6
        CRC16_Hi(52) = 118
        CRC16_Hi(53) = 102
        CRC16_Hi(54) = 86
        CRC16_Hi(55) = 70
        CRC16_Hi(56) = 183
        CRC16_Hi(57) = 167
        CRC16_Hi(58) = 151
        CRC16_Hi(59) = 135
        CRC16_Hi(60) = 247
        CRC16_Hi(61) = 231
        CRC16_Hi(62) = 215
        CRC16_Hi(63) = 199
        CRC16_Hi(64) = 72
        CRC16_Hi(65) = 88
        CRC16_Hi(66) = 104
        CRC16_Hi(67) = 120
        CRC16_Hi(68) = 8
        CRC16_Hi(69) = 24
        CRC16_Hi(70) = 40
        CRC16_Hi(71) = 56
        CRC16_Hi(72) = 201
        CRC16_Hi(73) = 217
        CRC16_Hi(74) = 233
        CRC16_Hi(75) = 249
        CRC16_Hi(76) = 137
        CRC16_Hi(77) = 153
        CRC16_Hi(78) = 169
        CRC16_Hi(79) = 185
        CRC16_Hi(80) = 90
        CRC16_Hi(81) = 74
        CRC16_Hi(82) = 122
        CRC16_Hi(83) = 106
        CRC16_Hi(84) = 26
        CRC16_Hi(85) = 10
        CRC16_Hi(86) = 58
        CRC16_Hi(87) = 42
        CRC16_Hi(88) = 219
        CRC16_Hi(89) = 203
        CRC16_Hi(90) = 251
        CRC16_Hi(91) = 235
        CRC16_Hi(92) = 155
        CRC16_Hi(93) = 139
        CRC16_Hi(94) = 187
        CRC16_Hi(95) = 171
        CRC16_Hi(96) = 108
        CRC16_Hi(97) = 124
        CRC16_Hi(98) = 76
        CRC16_Hi(99) = 92
        CRC16_Hi(100) = 44
        CRC16_Hi(101) = 60
        CRC16_Hi(102) = 12
        CRC16_Hi(103) = 28
        CRC16_Hi(104) = 237
        CRC16_Hi(105) = 253
        CRC16_Hi(106) = 205
        CRC16_Hi(107) = 221
        CRC16_Hi(108) = 173
        CRC16_Hi(109) = 189
        CRC16_Hi(110) = 141
        CRC16_Hi(111) = 157
        CRC16_Hi(112) = 126
        CRC16_Hi(113) = 110
        CRC16_Hi(114) = 94
        CRC16_Hi(115) = 78
        CRC16_Hi(116) = 62
        CRC16_Hi(117) = 46
        CRC16_Hi(118) = 30
        CRC16_Hi(119) = 14
        CRC16_Hi(120) = 255
        CRC16_Hi(121) = 239
        CRC16_Hi(122) = 223
        CRC16_Hi(123) = 207
        CRC16_Hi(124) = 191
        CRC16_Hi(125) = 175
        CRC16_Hi(126) = 159
        CRC16_Hi(127) = 143
        CRC16_Hi(128) = 145
        CRC16_Hi(129) = 129
        CRC16_Hi(130) = 177
        CRC16_Hi(131) = 161
        CRC16_Hi(132) = 209
        CRC16_Hi(133) = 193
        CRC16_Hi(134) = 241
        CRC16_Hi(135) = 225
        CRC16_Hi(136) = 16
        CRC16_Hi(137) = 0
        CRC16_Hi(138) = 48
        CRC16_Hi(139) = 32
        CRC16_Hi(140) = 80
        CRC16_Hi(141) = 64
        CRC16_Hi(142) = 112
        CRC16_Hi(143) = 96
        CRC16_Hi(144) = 131
        CRC16_Hi(145) = 147
        CRC16_Hi(146) = 163
        CRC16_Hi(147) = 179
        CRC16_Hi(148) = 195
        CRC16_Hi(149) = 211
        CRC16_Hi(150) = 227
        CRC16_Hi(151) = 243
        CRC16_Hi(152) = 2
        CRC16_Hi(153) = 18
        CRC16_Hi(154) = 34
        CRC16_Hi(155) = 50
        CRC16_Hi(156) = 66
        CRC16_Hi(157) = 82
        CRC16_Hi(158) = 98
        CRC16_Hi(159) = 114
        CRC16_Hi(160) = 181
        CRC16_Hi(161) = 165
        CRC16_Hi(162) = 149
        CRC16_Hi(163) = 133
        CRC16_Hi(164) = 245
        CRC16_Hi(165) = 229
        CRC16_Hi(166) = 213
        CRC16_Hi(167) = 197
        CRC16_Hi(168) = 52
        CRC16_Hi(169) = 36
        CRC16_Hi(170) = 20
        CRC16_Hi(171) = 4
        CRC16_Hi(172) = 116
        CRC16_Hi(173) = 100
        CRC16_Hi(174) = 84
        CRC16_Hi(175) = 68
        CRC16_Hi(176) = 167
        CRC16_Hi(177) = 183
        CRC16_Hi(178) = 135
        CRC16_Hi(179) = 151
        CRC16_Hi(180) = 231
        CRC16_Hi(181) = 247
        CRC16_Hi(182) = 199
        CRC16_Hi(183) = 215
        CRC16_Hi(184) = 38
        CRC16_Hi(185) = 54
        CRC16_Hi(186) = 6
        CRC16_Hi(187) = 22
        CRC16_Hi(188) = 102
        CRC16_Hi(189) = 118
        CRC16_Hi(190) = 70
        CRC16_Hi(191) = 86
        CRC16_Hi(192) = 217
        CRC16_Hi(193) = 201
        CRC16_Hi(194) = 249
        CRC16_Hi(195) = 233
        CRC16_Hi(196) = 153
        CRC16_Hi(197) = 137
        CRC16_Hi(198) = 185
        CRC16_Hi(199) = 169
        CRC16_Hi(200) = 88
        CRC16_Hi(201) = 72
        CRC16_Hi(202) = 120
        CRC16_Hi(203) = 104
        CRC16_Hi(204) = 24
        CRC16_Hi(205) = 8
        CRC16_Hi(206) = 56
        CRC16_Hi(207) = 40
        CRC16_Hi(208) = 203
        CRC16_Hi(209) = 219
        CRC16_Hi(210) = 235
        CRC16_Hi(211) = 251
        CRC16_Hi(212) = 139
        CRC16_Hi(213) = 155
        CRC16_Hi(214) = 171
        CRC16_Hi(215) = 187
        CRC16_Hi(216) = 74
        CRC16_Hi(217) = 90
        CRC16_Hi(218) = 106
        CRC16_Hi(219) = 122
        CRC16_Hi(220) = 10
        CRC16_Hi(221) = 26
        CRC16_Hi(222) = 42
        CRC16_Hi(223) = 58
        CRC16_Hi(224) = 253
        CRC16_Hi(225) = 237
        CRC16_Hi(226) = 221
        CRC16_Hi(227) = 205
        CRC16_Hi(228) = 189
        CRC16_Hi(229) = 173
        CRC16_Hi(230) = 157
        CRC16_Hi(231) = 141
        CRC16_Hi(232) = 124
        CRC16_Hi(233) = 108
        CRC16_Hi(234) = 92
        CRC16_Hi(235) = 76
        CRC16_Hi(236) = 60
        CRC16_Hi(237) = 44
        CRC16_Hi(238) = 28
        CRC16_Hi(239) = 12
        CRC16_Hi(240) = 239
        CRC16_Hi(241) = 255
        CRC16_Hi(242) = 207
        CRC16_Hi(243) = 223
        CRC16_Hi(244) = 175
        CRC16_Hi(245) = 191
        CRC16_Hi(246) = 143
        CRC16_Hi(247) = 159
        CRC16_Hi(248) = 110
        CRC16_Hi(249) = 126
        CRC16_Hi(250) = 78
        CRC16_Hi(251) = 94
        CRC16_Hi(252) = 46
        CRC16_Hi(253) = 62
        CRC16_Hi(254) = 14
        CRC16_Hi(255) = 30


        'CRC16_Lo
        CRC16_Lo(0) = 0
        CRC16_Lo(1) = 33
        CRC16_Lo(2) = 66
        CRC16_Lo(3) = 99
        CRC16_Lo(4) = 132
        CRC16_Lo(5) = 165
        CRC16_Lo(6) = 198
        CRC16_Lo(7) = 231
        CRC16_Lo(8) = 8
        CRC16_Lo(9) = 41
        CRC16_Lo(10) = 74
        CRC16_Lo(11) = 107
        CRC16_Lo(12) = 140
        CRC16_Lo(13) = 173
        CRC16_Lo(14) = 206
        CRC16_Lo(15) = 239
        CRC16_Lo(16) = 49
        CRC16_Lo(17) = 16
        CRC16_Lo(18) = 115
        CRC16_Lo(19) = 82
        CRC16_Lo(20) = 181
        CRC16_Lo(21) = 148
        CRC16_Lo(22) = 247
        CRC16_Lo(23) = 214
        CRC16_Lo(24) = 57
        CRC16_Lo(25) = 24
        CRC16_Lo(26) = 123
        CRC16_Lo(27) = 90
        CRC16_Lo(28) = 189
        CRC16_Lo(29) = 156
        CRC16_Lo(30) = 255
        CRC16_Lo(31) = 222
        CRC16_Lo(32) = 98
        CRC16_Lo(33) = 67
        CRC16_Lo(34) = 32
        CRC16_Lo(35) = 1
        CRC16_Lo(36) = 230
        CRC16_Lo(37) = 199
        CRC16_Lo(38) = 164
        CRC16_Lo(39) = 133
        CRC16_Lo(40) = 106
        CRC16_Lo(41) = 75
        CRC16_Lo(42) = 40
        CRC16_Lo(43) = 9
        CRC16_Lo(44) = 238
        CRC16_Lo(45) = 207
        CRC16_Lo(46) = 172
        CRC16_Lo(47) = 141
        CRC16_Lo(48) = 83
        CRC16_Lo(49) = 114
        CRC16_Lo(50) = 17
        CRC16_Lo(51) = 48
        CRC16_Lo(52) = 215
        CRC16_Lo(53) = 246
        CRC16_Lo(54) = 149
        CRC16_Lo(55) = 180
        CRC16_Lo(56) = 91
        CRC16_Lo(57) = 122
        CRC16_Lo(58) = 25
        CRC16_Lo(59) = 56
        CRC16_Lo(60) = 223
        CRC16_Lo(61) = 254
        CRC16_Lo(62) = 157
        CRC16_Lo(63) = 188
        CRC16_Lo(64) = 196
        CRC16_Lo(65) = 229
        CRC16_Lo(66) = 134
        CRC16_Lo(67) = 167
        CRC16_Lo(68) = 64
        CRC16_Lo(69) = 97
        CRC16_Lo(70) = 2
        CRC16_Lo(71) = 35
        CRC16_Lo(72) = 204
        CRC16_Lo(73) = 237
        CRC16_Lo(74) = 142
        CRC16_Lo(75) = 175
        CRC16_Lo(76) = 72
        CRC16_Lo(77) = 105
        CRC16_Lo(78) = 10
        CRC16_Lo(79) = 43
        CRC16_Lo(80) = 245
        CRC16_Lo(81) = 212
        CRC16_Lo(82) = 183
        CRC16_Lo(83) = 150
        CRC16_Lo(84) = 113
        CRC16_Lo(85) = 80
        CRC16_Lo(86) = 51
        CRC16_Lo(87) = 18
        CRC16_Lo(88) = 253
        CRC16_Lo(89) = 220
        CRC16_Lo(90) = 191
        CRC16_Lo(91) = 158
        CRC16_Lo(92) = 121
        CRC16_Lo(93) = 88
        CRC16_Lo(94) = 59
        CRC16_Lo(95) = 26
        CRC16_Lo(96) = 166
        CRC16_Lo(97) = 135
        CRC16_Lo(98) = 228
        CRC16_Lo(99) = 197
        CRC16_Lo(100) = 34
        CRC16_Lo(101) = 3
        CRC16_Lo(102) = 96
        CRC16_Lo(103) = 65
        CRC16_Lo(104) = 174
        CRC16_Lo(105) = 143
        CRC16_Lo(106) = 236
        CRC16_Lo(107) = 205
        CRC16_Lo(108) = 42
        CRC16_Lo(109) = 11
        CRC16_Lo(110) = 104
        CRC16_Lo(111) = 73
        CRC16_Lo(112) = 151
        CRC16_Lo(113) = 182
        CRC16_Lo(114) = 213
        CRC16_Lo(115) = 244
        CRC16_Lo(116) = 19
        CRC16_Lo(117) = 50
        CRC16_Lo(118) = 81
        CRC16_Lo(119) = 112
        CRC16_Lo(120) = 159
        CRC16_Lo(121) = 190
        CRC16_Lo(122) = 221
        CRC16_Lo(123) = 252
        CRC16_Lo(124) = 27
        CRC16_Lo(125) = 58
        CRC16_Lo(126) = 89
        CRC16_Lo(127) = 120
        CRC16_Lo(128) = 136
        CRC16_Lo(129) = 169
        CRC16_Lo(130) = 202
        CRC16_Lo(131) = 235
        CRC16_Lo(132) = 12
        CRC16_Lo(133) = 45
        CRC16_Lo(134) = 78
        CRC16_Lo(135) = 111
        CRC16_Lo(136) = 128
        CRC16_Lo(137) = 161
        CRC16_Lo(138) = 194
        CRC16_Lo(139) = 227
        CRC16_Lo(140) = 4
        CRC16_Lo(141) = 37
        CRC16_Lo(142) = 70
        CRC16_Lo(143) = 103
        CRC16_Lo(144) = 185
        CRC16_Lo(145) = 152
        CRC16_Lo(146) = 251
        CRC16_Lo(147) = 218
        CRC16_Lo(148) = 61
        CRC16_Lo(149) = 28
        CRC16_Lo(150) = 127
        CRC16_Lo(151) = 94
        CRC16_Lo(152) = 177
        CRC16_Lo(153) = 144
        CRC16_Lo(154) = 243
        CRC16_Lo(155) = 210
        CRC16_Lo(156) = 53
        CRC16_Lo(157) = 20
        CRC16_Lo(158) = 119
        CRC16_Lo(159) = 86
        CRC16_Lo(160) = 234
        CRC16_Lo(161) = 203
        CRC16_Lo(162) = 168
        CRC16_Lo(163) = 137
        CRC16_Lo(164) = 110
        CRC16_Lo(165) = 79
        CRC16_Lo(166) = 44
        CRC16_Lo(167) = 13
        CRC16_Lo(168) = 226
        CRC16_Lo(169) = 195
        CRC16_Lo(170) = 160
        CRC16_Lo(171) = 129
        CRC16_Lo(172) = 102
        CRC16_Lo(173) = 71
        CRC16_Lo(174) = 36
        CRC16_Lo(175) = 5
        CRC16_Lo(176) = 219
        CRC16_Lo(177) = 250
        CRC16_Lo(178) = 153
        CRC16_Lo(179) = 184
        CRC16_Lo(180) = 95
        CRC16_Lo(181) = 126
        CRC16_Lo(182) = 29
        CRC16_Lo(183) = 60
        CRC16_Lo(184) = 211
        CRC16_Lo(185) = 242
        CRC16_Lo(186) = 145
        CRC16_Lo(187) = 176
        CRC16_Lo(188) = 87
        CRC16_Lo(189) = 118
        CRC16_Lo(190) = 21
        CRC16_Lo(191) = 52
        CRC16_Lo(192) = 76
        CRC16_Lo(193) = 109
        CRC16_Lo(194) = 14
        CRC16_Lo(195) = 47
        CRC16_Lo(196) = 200
        CRC16_Lo(197) = 233
        CRC16_Lo(198) = 138
        CRC16_Lo(199) = 171
        CRC16_Lo(200) = 68
        CRC16_Lo(201) = 101
        CRC16_Lo(202) = 6
        CRC16_Lo(203) = 39
        CRC16_Lo(204) = 192
        CRC16_Lo(205) = 225
        CRC16_Lo(206) = 130
        CRC16_Lo(207) = 163
        CRC16_Lo(208) = 125
        CRC16_Lo(209) = 92
        CRC16_Lo(210) = 63
        CRC16_Lo(211) = 30
        CRC16_Lo(212) = 249
        CRC16_Lo(213) = 216
        CRC16_Lo(214) = 187
        CRC16_Lo(215) = 154
        CRC16_Lo(216) = 117
        CRC16_Lo(217) = 84
        CRC16_Lo(218) = 55
        CRC16_Lo(219) = 22
        CRC16_Lo(220) = 241
        CRC16_Lo(221) = 208
        CRC16_Lo(222) = 179
        CRC16_Lo(223) = 146
        CRC16_Lo(224) = 46
        CRC16_Lo(225) = 15
        CRC16_Lo(226) = 108
        CRC16_Lo(227) = 77
        CRC16_Lo(228) = 170
        CRC16_Lo(229) = 139
        CRC16_Lo(230) = 232
        CRC16_Lo(231) = 201
        CRC16_Lo(232) = 38
        CRC16_Lo(233) = 7
        CRC16_Lo(234) = 100
        CRC16_Lo(235) = 69
        CRC16_Lo(236) = 162
        CRC16_Lo(237) = 131
        CRC16_Lo(238) = 224
        CRC16_Lo(239) = 193
        CRC16_Lo(240) = 31
        CRC16_Lo(241) = 62
        CRC16_Lo(242) = 93
        CRC16_Lo(243) = 124
        CRC16_Lo(244) = 155
        CRC16_Lo(245) = 186
        CRC16_Lo(246) = 217
        CRC16_Lo(247) = 248
        CRC16_Lo(248) = 23
        CRC16_Lo(249) = 54
        CRC16_Lo(250) = 85
        CRC16_Lo(251) = 116
        CRC16_Lo(252) = 147
        CRC16_Lo(253) = 178
        CRC16_Lo(254) = 209
        CRC16_Lo(255) = 240


    End Sub

    ''' <summary>
    ''' Friend wrappers that let derived classes and other code in the assembly raise these events,
    ''' since RaiseEvent works only inside the declaring class.
    ''' </summary>
    Friend Sub switchState_(state_ As Controller.State_e)
        RaiseEvent SwitchState(state_)
    End Sub
    Friend Sub RaisEventDecoder_gefunden(typ As String, cvlen As Integer, sound As Boolean, cv_coll As Collection, Decoder_Startbyte As Integer)
        RaiseEvent Decoder_gefunden_(typ, cvlen, sound, cv_coll, Decoder_Startbyte)
    End Sub
    Friend Sub RaisEventDecoderUpdatefertig()
        RaiseEvent Decoder_update_fertig()
    End Sub


End Class
