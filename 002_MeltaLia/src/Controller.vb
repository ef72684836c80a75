' Coordinates a serial-connected base unit, the handhelds it finds by CAN address, and one
' decoder, and moves all of them through a single state field that callers poll. The connect
' methods replace basis and start its connect on a new thread. Events raised by basis then advance
' the state and trigger follow-up searches: device found, search finished, frame received, decoder
' found and update finished. Decoder search, decoder update, base update, sound upload and CV
' reading run on BackgroundWorkers, and their completion handlers return the state to a resting
' value. Handheld transfers are stepped frame by frame through int_sendORErr, and callers learn of
' changes through read-once flags rather than events.
Imports System.ComponentModel
Imports LorroLia

Public Class Controller
    Implements GUI_Interface
#Region "Vars"

    ''' <summary>
    ''' Receives the port name, baud rate and handshake of each base unit that answers, in
    ''' int_basisgefunden.
    ''' </summary>
    Private WithEvents DataPool As DataPool_c = New DataPool_c
    Private WithEvents Log As Log_c
    Private Shared WithEvents myInstance As Controller
    ''' <summary>
    ''' Current connection; because it is declared WithEvents, each assignment in the connect and
    ''' revive methods moves every Handles basis.* handler to the new object and detaches it from
    ''' the old one.
    ''' </summary>
    Private WithEvents basis As Basis_alt_c
    ''' <summary>
    ''' Handhelds indexed by CAN address; the upper bound 256 gives 257 slots, so every Byte address
    ''' 0 to 255 fits, and slot 256 is kept as the pseudo address used when reviving a handheld.
    ''' </summary>
    Private device(256) As MX31x_MXFU_MX21_c
    ''' <summary>
    ''' Set only by the Decoder_gefunden_ handler and cleared at the start of each decoder search,
    ''' so Nothing after a search means no decoder answered.
    ''' </summary>
    Private decoder As Decoder_c

    ''' <summary>
    ''' Which device the running transfer belongs to: 0 means the base unit or decoder, whose
    ''' incoming frames are ignored; 1 to 255 means a handheld in device; 256 means the revive
    ''' pseudo slot.
    ''' </summary>
    Private _momCanAdr As Integer = 0
    ''' <summary>
    ''' The guards in the action methods compare against this value, so every handler that ends an
    ''' action must set it back to a resting state or later actions are refused.
    ''' </summary>
    Private _momAktivität As State_e = State_e.KeineVerbindung
    Private _connectTime As Date
    Private _somethingHasChanged As Boolean = False
    Private _newDeviceFound As Boolean = False
    ''' <summary>
    ''' True after connectToMXDecup; it makes a base that reports itself as MX31ZLBasis count as an
    ''' update device instead of starting a handheld search.
    ''' </summary>
    Private UseBaisAsDecUP As Boolean = False

#End Region
#Region "My States"
    ''' <summary>
    ''' Category attributes split connection states (Z) from running actions (A); each Description
    ''' holds the German text to show for that state.
    ''' </summary>
    Public Enum State_e
        <Description("Keine Verbindung"), Category("Z")> KeineVerbindung = 0

        <Description("Basisgerät gefunden"), Category("Z")> BasisgerätGefunden  'Nötig
        <Description("Fahrpult gefunden"), Category("Z")> FahrpulteSucheAbgeschlossen  'Diese zeigt an das auch offline Geräte gleich wieder hochgeladen werden können
        <Description("Ein Gerät zum Updaten gefunden"), Category("Z")> DecupGefunden  'Anzeigen das der Decoder programmiert werden kann
        <Description("Decoder gefunden"), Category("Z")> DecoderGefundnen  'Ein Decoder gefunden der jetzt modifiziert werden kann
        <Description("Warten"), Category("Z")> Warten  'Basis ist beschäftigt... Warten bis Fertig--> Oberfläche sollte blockiert werden

        'Aktionen
        <Description("Suche MX1"), Category("A")> sucheBasisMX1
        <Description("Suche MX31ZL (Basis)"), Category("A")> sucheBasisMX31ZL
        <Description("Suche MXDecup"), Category("A")> sucheMXDecup

        <Description("Suche MX31"), Category("A")> sucheMX31
        <Description("Suche MX31ZL"), Category("A")> sucheMX31ZL
        <Description("Suche MXFU"), Category("A")> sucheMXFU
        <Description("Suche MX21"), Category("A")> sucheMX21
        <Description("Suchen Decoder"), Category("A")> sucheDecoder
        <Description("Update Basis"), Category("A")> updateBasis
        <Description("Update Fahrpult"), Category("A")> updateFahrpult
        <Description("Update Decoder"), Category("A")> updateDecoder
        <Description("Lade Sprachen"), Category("A")> ladeSprachen
        <Description("Lade Sound"), Category("A")> ladeSound
        <Description("Lade CV's"), Category("A")> ladeCVs
        <Description("Lese CV's"), Category("A")> leseCVs

        <Description("Reanimiere MX1"), Category("A")> renimiereMX1
        <Description("Reanimiere Fahrpult"), Category("A")> renimiereFahrpult
        <Description("Reanimiere Decoder"), Category("A")> renimiereDecoder
    End Enum

#End Region
#Region "Properties"
    Public ReadOnly Property getVersion As String
        Get
            ' Builds major.minor.revision with minor and revision padded to two digits, so 3, 4
            ' and 2 give 3.04.02; the major part is not padded, unlike the string int_Neustart
            ' builds.
            Return My.Settings.VersionHnr.ToString & "." & My.Settings.VersionNnr.ToString("00") & "." & My.Settings.VersionRev.ToString("00")
        End Get
    End Property
    Public ReadOnly Property getDBState As DBManager.DBAnzeigeState
        Get
            Return DBManager.getDBState
        End Get
    End Property
    ''' <summary>
    ''' Has no declared type, so it returns Object; it reads 0 before any connection exists.
    ''' </summary>
    Public ReadOnly Property TxBytes
        Get
            If basis Is Nothing Then Return 0
            Return basis.getTransmittedBytes
        End Get
    End Property
    Public ReadOnly Property RxBytes
        Get
            If basis Is Nothing Then Return 0
            Return basis.getRecivedBytes
        End Get
    End Property
    Public ReadOnly Property ConnectTime As Date
        Get
            Return _connectTime
        End Get
    End Property
    Public ReadOnly Property GlobalProgress As Integer
        Get
            If basis Is Nothing Then Return 0
            ' Address 0 and the pseudo address 256 both report the base unit's progress; any other
            ' address reads the handheld in that slot, which must not be Nothing.
            If _momCanAdr = 0 Or _momCanAdr = 256 Then Return basis.getmomFortschrit()
            Return device(_momCanAdr).getmomFortschrit
        End Get
    End Property
    Public ReadOnly Property CurrentAction() As State_e
        Get
            Return _momAktivität
        End Get
    End Property

    ''' <summary>
    ''' Hands out the live array itself, so callers see devices added by later searches and can also
    ''' change its slots.
    ''' </summary>
    Public ReadOnly Property getDevice() As Array
        Get
            Return device
        End Get
    End Property
    Public ReadOnly Property getDecoder() As Decoder_c
        Get
            Return decoder
        End Get
    End Property
    Public ReadOnly Property getBasis() As Basis_alt_c
        Get
            Return basis
        End Get
    End Property
    Public ReadOnly Property getDecup() As Decup_c
        Get
            Return basis
        End Get
    End Property

    '--This property is my invention to indicate
    'someone to reload
    Public ReadOnly Property somethingHasChanged As Boolean
        Get
            ' Read-once: the getter clears the flag, so callers polling it share one notification
            ' and only the first sees True.
            If Me._somethingHasChanged = True Then
                Me._somethingHasChanged = False
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    'if only a new device is find, this will be cached here
    Public ReadOnly Property newDeviceFound As Boolean
        Get
            ' Also read-once; setNewDeviceFound raises this together with somethingHasChanged, so
            ' a found device is also reported as a change.
            If Me._newDeviceFound = True Then
                Me._newDeviceFound = False
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private Sub setNewDeviceFound()
        Me._somethingHasChanged = True
        Me._newDeviceFound = True
    End Sub

    Private Sub setSomethingChanged()
        Me._somethingHasChanged = True
    End Sub

#End Region
#Region "Connect"
    ''' <summary>
    ''' Resets the transfer address and state, closes any old port and replaces basis, then runs its
    ''' connect on a new thread, so this returns at once and the outcome arrives through the
    ''' Basisgerät_gefunden event.
    ''' </summary>
    Public Function connectTOBasis(ByVal forcePort As String, ByVal forceHandshake As System.IO.Ports.Handshake) As Boolean
        Log_c.writeALog("connectTOBasis(forcePort=" & forcePort.ToString & "forceHandshake:" & forceHandshake.ToString & ")")
        Me._momCanAdr = 0
        Me._momAktivität = State_e.sucheBasisMX1
        Me.UseBaisAsDecUP = False
        int_tryClosePort()
        Me.basis = New MX1_c(forcePort, forceHandshake)
        ' The thread target is bound to the new basis object, so the thread must be created after
        ' the assignment above.
        Dim th As New System.Threading.Thread(AddressOf basis.connect)
        th.Start()
        Me.setSomethingChanged()
    End Function

    Public Function connectTOBasis() As Boolean
        Log_c.writeALog("connectTOBasis()")
        Me._momCanAdr = 0
        Me._momAktivität = State_e.sucheBasisMX1
        Me.UseBaisAsDecUP = False
        int_tryClosePort()
        ' Same sequence as the overload above, but the base object is built with DeviceType.NON
        ' instead of a forced port and handshake.
        Me.basis = New MX1_c(Device_c.DeviceType.NON)
        Dim th As New System.Threading.Thread(AddressOf basis.connect)
        th.Start()
        Me.setSomethingChanged()

    End Function

    ''' <summary>
    ''' Like connectTOBasis, but sets UseBaisAsDecUP first, so int_basisgefunden treats the
    ''' answering device as an update device; typ chooses the kind passed to Decup_c.
    ''' </summary>
    Public Function connectToMXDecup(ByVal typ As Device_c.DeviceType) As Boolean
        Log_c.writeALog("connectToMXDecup")
        Log_c.writeAParameterToString(typ)
        Me.UseBaisAsDecUP = True
        Me._momCanAdr = 0
        Me._momAktivität = State_e.sucheMXDecup
        int_tryClosePort()
        Me.basis = New Decup_c(typ)
        Dim th As New System.Threading.Thread(AddressOf basis.connect)
        th.Start()
        Me.setSomethingChanged()
    End Function

    'Gerät gefunden... was jetzt
    Private Sub int_basisgefunden() Handles basis.Basisgerät_gefunden
        ' The port settings are stored before the type is checked, so they are kept even when the
        ' type is NON.
        Me._connectTime = Date.Now
        Me.DataPool.comport = basis.PortName
        Me.DataPool.comspeed = basis.BaudRate
        Me.DataPool.handschake = basis.Handshake
        Select Case basis.myTyp
            ' In this Case list only the first item uses Is =; the others are plain values, and
            ' all three base types land here.
            Case Is = Device_c.DeviceType.MX1, Device_c.DeviceType.MX1_2000, Device_c.DeviceType.MX1EC
                Me._momAktivität = State_e.BasisgerätGefunden
                Me.setNewDeviceFound()

            Case Is = Device_c.DeviceType.MX31ZLBasis
                ' The state is set to BasisgerätGefunden before SucheMX31ZL because that search
                ' returns False unless the state is already a resting one.
                If Me.UseBaisAsDecUP = False Then
                    Me._momAktivität = State_e.BasisgerätGefunden
                    SucheMX31ZL()
                    Me.setNewDeviceFound()
                Else
                    Me._momAktivität = State_e.DecupGefunden
                    Me.setNewDeviceFound()
                End If

            Case Is = Device_c.DeviceType.MXDecup
                Me._momAktivität = State_e.DecupGefunden
                Me.setNewDeviceFound()
            ' NON means no device answered; the state goes back to KeineVerbindung, and only a
            ' change is flagged, not a new device.
            Case Is = Device_c.DeviceType.NON
                Me._momAktivität = State_e.KeineVerbindung
                Me.setSomethingChanged()

        End Select


    End Sub

#End Region
#Region "search"
    ''' <summary>
    ''' Each handheld search runs only from BasisgerätGefunden or FahrpulteSucheAbgeschlossen, so
    ''' one search cannot start while another is running; its completion comes back through the
    ''' suche_fahrpult event.
    ''' </summary>
    Private Function SucheMX31() As Boolean
        Log_c.writeALog("SucheMX31")
        If (Not Me.CurrentAction = State_e.BasisgerätGefunden) And (Not Me.CurrentAction = State_e.FahrpulteSucheAbgeschlossen) Then Return False
        Me._momAktivität = State_e.sucheMX31
        Me.basis.sucheGeräte(Device_c.DeviceType.MX31)
        Me.setSomethingChanged()
    End Function


    Private Function SucheMX31ZL() As Boolean
        Log_c.writeALog("SucheMX31ZL")
        If (Not Me.CurrentAction = State_e.BasisgerätGefunden) And (Not Me.CurrentAction = State_e.FahrpulteSucheAbgeschlossen) Then Return False
        Me._momAktivität = State_e.sucheMX31ZL
        Me.basis.sucheGeräte(Device_c.DeviceType.MX31ZL)
        Me.setSomethingChanged()
    End Function

    Private Function SucheMX21() As Boolean
        Log_c.writeALog("SucheMX21")
        If (Not Me.CurrentAction = State_e.BasisgerätGefunden) And (Not Me.CurrentAction = State_e.FahrpulteSucheAbgeschlossen) Then Return False
        Me._momAktivität = State_e.sucheMX21
        Me.basis.sucheGeräte(Device_c.DeviceType.MX21)
        Me.setSomethingChanged()

    End Function

    Private Function SucheMXFU() As Boolean
        Log_c.writeALog("SucheMXFU")
        'MXFUs und FUs brauchen firmaware version... nicht alle Geräte können auf soeine version upgedated werden.
        'also 5.3x brauch mind version 5.25
        If (Not Me.CurrentAction = State_e.BasisgerätGefunden) And (Not Me.CurrentAction = State_e.FahrpulteSucheAbgeschlossen) Then Return False

        Me._momAktivität = State_e.sucheMXFU
        Me.basis.sucheGeräte(Device_c.DeviceType.MXFU)
        Me.setSomethingChanged()
    End Function

#Region "Decoder"

    ''' <summary>
    ''' Its DoWork runs the blocking decoder search off the calling thread, and its
    ''' RunWorkerCompleted handler sets the resulting state.
    ''' </summary>
    Private WithEvents bwDecoderSuchen As New System.ComponentModel.BackgroundWorker
    Public Function SucheDecoder() As Boolean
        Log_c.writeALog("SucheDecoder")
        ' Allowed from DecupGefunden or DecoderGefundnen, so a search can be repeated after a
        ' decoder was found; the state stays Warten while the search runs.
        If (Not Me.CurrentAction = State_e.DecupGefunden) And (Not Me.CurrentAction = State_e.DecoderGefundnen) Then Return False
        Me._momAktivität = State_e.Warten
        ' A decoder found before must be found again.
        Me.decoder = Nothing
        ' RunWorkerAsync throws if the worker is still busy; the state guard above keeps a second
        ' call out while Warten is set.
        Me.bwDecoderSuchen.RunWorkerAsync()
        Me.setSomethingChanged()
    End Function
    Private Sub int_sucheDecoderThread() Handles bwDecoderSuchen.DoWork
        ' During this call the Decoder_gefunden_ event may fill decoder; nothing is returned from
        ' here.
        Me.basis.sucheGeräte(Device_c.DeviceType.Decoder)
    End Sub
    Private Sub int_decoderSucheFertig() Handles bwDecoderSuchen.RunWorkerCompleted
        Log_c.writeALog("int_decoderSucheFertig")
        ' If decoder is still Nothing, no Decoder_gefunden_ event came during the search, so the
        ' state falls back to DecupGefunden.
        If Me.decoder Is Nothing Then
            '--Es wurde kein Decoder gefunden
            Me._momAktivität = State_e.DecupGefunden
            Me.setSomethingChanged()
        Else
            Me._momAktivität = State_e.DecoderGefundnen
            Me.setNewDeviceFound()
        End If


    End Sub

#End Region
#End Region
#Region "Updates"
#Region "Updates MX1"
    'reanimieren Mx 1
    Public Function reanimierenMX1Vorbereiten(ByVal FW_File As String, ByVal typ As Device_c.DeviceType, ByVal comport As String) As Boolean
        ' First half of a base revive: builds a fresh base object, sets the requested type and
        ' port, and loads the firmware file. reanimierenMX1Start must follow to run the revive.
        ' Returns what UpdateDatenBereitstellen reports for the file.
        Log_c.writeALog("reanimierenMX1Vorbereiten")
        Dim returnVal As Boolean = False

        ' The old connection's port is closed before basis is replaced, so the revive can open it.
        int_tryClosePort()
        ' Created as DeviceType.MX1 and then overwritten by typ, so the requested revive type is
        ' the one basis keeps.
        Me.basis = New MX1_c(Device_c.DeviceType.MX1)
        Me.basis.myTyp = typ
        Me.basis.Reanimieren_ComPort = comport
        returnVal = Me.basis.UpdateDatenBereitstellen(FW_File)
        Me.setSomethingChanged()
        Return (returnVal)
    End Function

    ''' <summary>
    ''' Runs basis.Reanimieren on its own thread, using the basis prepared by
    ''' reanimierenMX1Vorbereiten; the connect time restarts here, so elapsed time counts from the
    ''' revive.
    ''' </summary>
    Public Function reanimierenMX1Start() As Boolean
        Log_c.writeALog("reanimierenMX1Start")
        Me._momAktivität = State_e.renimiereMX1

        Dim th As New System.Threading.Thread(AddressOf basis.Reanimieren)
        th.Start()

        Me._connectTime = Date.Now
        Me.setSomethingChanged()
    End Function
#End Region
#Region "Reanimieren"
    Public Function reanimierenFahrpult(ByVal FW_File As String, ByVal typ As Device_c.DeviceType) As Boolean
        ' Revives a handheld without a prior search or state check: a device is built in pseudo
        ' slot 256, marked for revive, and the first result of its Update is sent at once; later
        ' steps arrive through GerätDataIncoming.
        Log_c.writeALog("reanimierenFahrpult")
        Log_c.writeAParameterToString(FW_File, typ)
        Me._momAktivität = State_e.renimiereFahrpult
        '--send all frames to port 30
        Me.basis.AskPortin30ms = True

        'Can Adrr = 256... pseudo Adr
        Dim updateDevice As Device_c.daten_s
        ' Must be set before frames arrive, because int_Handels_GerätDataIncoming routes them by
        ' this address.
        Me._momCanAdr = 256
        updateDevice.CanNr = Me._momCanAdr
        updateDevice.typ = typ
        Me.device(256) = New MX31x_MXFU_MX21_c(updateDevice)
        Me.device(256).NextUpdateIsReanimieren = True
        Dim returnVal As MX31x_MXFU_MX21_c.FahrpultUpdateRückgabe = Me.device(256).Update(FW_File)

        Me.setSomethingChanged()
        Return (int_sendORErr(returnVal))
    End Function

    Public Function reanimierenDecoder(ByVal FW_File As String, ByVal typ As Device_c.DeviceType) As Boolean
        ' The decoder revive runs synchronously on the calling thread and returns the result of
        ' basis.Reanimieren; the type is stored both as a display number and as the device type.
        Log_c.writeALog("reanimierenDecoder")
        Log_c.writeAParameterToString(FW_File, typ)
        Me._momAktivität = State_e.renimiereDecoder
        Me.basis.UpdateFile = FW_File
        Me.basis.myAnzeigeTyp = CInt(typ)
        Me.basis.myTyp = typ
        Me.setSomethingChanged()
        Return Me.basis.Reanimieren()
    End Function
#End Region
#Region "Update MX/1"
    Private WithEvents bwBasisUpdate As New System.ComponentModel.BackgroundWorker
    Public Function updateMX1(ByVal FW_File As String) As Boolean
        ' Only from BasisgerätGefunden. basis.Update runs as the DoWork of a new worker;
        ' int_MX1UpdateFertig_ is set both as basis.UpdateFertig and, through WithEvents, as the
        ' RunWorkerCompleted handler.
        Log_c.writeALog("updateMX1")
        Log_c.writeAParameterToString(FW_File)
        If Not Me.CurrentAction = State_e.BasisgerätGefunden Then Return False
        Me._momCanAdr = 0
        Me._momAktivität = State_e.updateBasis
        Me.basis.UpdateFile = FW_File
        Me.basis.UpdateFertig = New Basis_alt_c.UpdateFertig_Delegate(AddressOf Me.int_MX1UpdateFertig_)
        ' A new worker is made for each update; assigning the WithEvents field hooks
        ' int_MX1UpdateFertig_ to it, while DoWork is attached by hand below because its target is
        ' the current basis.
        Me.bwBasisUpdate = New System.ComponentModel.BackgroundWorker
        AddHandler bwBasisUpdate.DoWork, AddressOf basis.Update
        Me.bwBasisUpdate.RunWorkerAsync()

        Me.setSomethingChanged()
    End Function

    Private Sub int_MX1UpdateFertig_() Handles bwBasisUpdate.RunWorkerCompleted
        ' Only flags a change; the state stays updateBasis until another event or connect sets it,
        ' so guarded actions are refused meanwhile.
        Log_c.writeALog("int_MX1UpdateFertig_")
        Me.setSomethingChanged()
    End Sub
#End Region
#Region "Update Fahrbult"
    Public Function updateFahrbult(ByVal FW_File As String, ByVal CanNum As Byte) As Boolean
        ' Only after the handheld search has finished. CanNum picks the slot in device, which must
        ' hold a handheld stored by int_FahrpultGefunden; the first frames are sent here and the
        ' rest follow frame by frame.
        Log_c.writeALog("updateFahrbult")
        Log_c.writeAParameterToString(FW_File, CanNum)
        If Not Me.CurrentAction = State_e.FahrpulteSucheAbgeschlossen Then Return False

        Me._momAktivität = State_e.updateFahrpult
        '--send all frames to port 30
        Me.basis.AskPortin30ms = True
        Me._momCanAdr = CanNum
        Dim returnVal As MX31x_MXFU_MX21_c.FahrpultUpdateRückgabe = Me.device(CanNum).Update(FW_File)
        Me.setSomethingChanged()
        Return (Me.int_sendORErr(returnVal))

    End Function
    Private WithEvents bwDecoderUpdate As New System.ComponentModel.BackgroundWorker
#End Region
#Region "Update Decoder"
    Public Function updateDecoder(ByVal FW_File As String) As Boolean
        ' Only with a found decoder. basis.Update runs on a new worker, and the end is reported by
        ' basis.Decoder_update_fertig rather than by the worker.
        Log_c.writeALog("updateDecoder mit FW file")
        Log_c.writeAParameterToString(FW_File)
        If Not Me.CurrentAction = State_e.DecoderGefundnen Then Return False
        Me._momCanAdr = 0
        Me._momAktivität = State_e.updateDecoder
        Me.basis.UpdateFile = FW_File
        Me.bwDecoderUpdate = New System.ComponentModel.BackgroundWorker
        AddHandler bwDecoderUpdate.DoWork, AddressOf basis.Update
        Me.bwDecoderUpdate.RunWorkerAsync()
        Me.setSomethingChanged()
    End Function

    Private Sub int_Decoder_update_fertig() Handles basis.Decoder_update_fertig
        Log_c.writeALog("int_Decoder_update_fertig")
        ' The state must be DecoderGefundnen before SucheDecoder, whose guard refuses
        ' updateDecoder; the search then clears decoder and fills it again.
        Me._momAktivität = State_e.DecoderGefundnen
        '--Decoder wieder suchen
        SucheDecoder()
    End Sub

#End Region
#End Region
#Region "Spracheninjection"
    Public Function ladeSprachen(ByVal FW_File As String, ByVal CanNum As Byte, ByVal SprPage As Integer) As Boolean
        ' Same stepping as updateFahrbult, with SprachenLaden loading language page SprPage onto
        ' the handheld at CanNum.
        Log_c.writeALog("ladeSprachen FW_File:" & FW_File.ToString & "")
        If Not Me.CurrentAction = State_e.FahrpulteSucheAbgeschlossen Then Return False
        Me._momAktivität = State_e.ladeSprachen
        '--send all frames to port 30
        Me.basis.AskPortin30ms = True
        Me._momCanAdr = CanNum
        Dim returnVal As MX31x_MXFU_MX21_c.FahrpultUpdateRückgabe = Me.device(CanNum).SprachenLaden(FW_File, SprPage)
        Me.setSomethingChanged()
        Return Me.int_sendORErr(returnVal)
    End Function
#End Region


    Private Sub int_Handels_GerätDataIncoming(ByVal lastframe() As Byte) Handles basis.GerätDataIncoming
        ' Frames are passed to a handheld only while a handheld transfer runs; with address 0 they
        ' belong to no handheld and are dropped.
        If Me._momCanAdr = 0 Then Exit Sub

        ' WeiterMachen decides the next frames and int_sendORErr sends them or ends the transfer;
        ' after updateFahrbult with CanNum 5, for example, each frame goes to device(5) until a
        ' result has Fertig or ErrorFlag set.
        Dim returnVal As MX31x_MXFU_MX21_c.FahrpultUpdateRückgabe = Me.device(Me._momCanAdr).WeiterMachen(lastframe)
        If Me.int_sendORErr(returnVal) = False Then
            Log_c.writeProtokoll("Error")
            Log_c.writeALog(returnVal.ToString())
        End If
    End Sub


    ''' <summary>
    ''' Returns False at once on ErrorFlag, without sending anything, and ends the transfer as Fertig
    ''' does. Otherwise it sends data items 1 to Count in order, sleeping delay milliseconds between
    ''' them when delay is set.
    ''' </summary>
    Private Function int_sendORErr(ByVal returnVal) As Object
        'prüfe ob fehler
        If returnVal.ErrorFlag = True Then
            ' Clears AskPortin30ms and returns to the resting state so another handheld action can
            ' start; unlike the Fertig branch, this branch flags no change.
            Me.basis.AskPortin30ms = False
            Me._momAktivität = State_e.FahrpulteSucheAbgeschlossen
            Return False
        End If
        'gibt es lastframes zum senden
        If Not returnVal.data Is Nothing Then
            ' Indexing starts at 1 and the Count items are sent in order.
            For i As Integer = 1 To returnVal.data.Count
                Me.basis.Sende(returnVal.data(i))
                If Not IsNothing(returnVal.delay) Then Threading.Thread.Sleep(returnVal.delay)
            Next
        End If
        If returnVal.Fertig = True Then
            Me.basis.AskPortin30ms = False
            Me.setSomethingChanged()
            Me._momAktivität = State_e.FahrpulteSucheAbgeschlossen
        End If
        Return True
    End Function
#Region "Sound Thread"
    ''' <summary>
    ''' The sound upload runs on this worker so the caller is not blocked; int_ladeZPP_Fertig
    ''' restores DecoderGefundnen afterwards.
    ''' </summary>
    Private WithEvents bwDecoderSound As New System.ComponentModel.BackgroundWorker
    Private SoundFile As String
    Public Function ladeSoundZPP(ByVal File As String) As Boolean
        ' Only with a found decoder, which the sound data is read into; the file path is kept in
        ' SoundFile for the worker.
        Log_c.writeALog("ladeSoundZPP File: " & File.ToString)
        If Not Me.CurrentAction = State_e.DecoderGefundnen Then Return False
        Me._momCanAdr = 0
        Me._momAktivität = State_e.ladeSound
        Me.SoundFile = File
        Me.bwDecoderSound.RunWorkerAsync()
        Me.setSomethingChanged()

    End Function
    Private Sub int_ladeZPP() Handles bwDecoderSound.DoWork
        Me._momCanAdr = 0
        ' Both the sound upload and the CV read lock on basis, so their use of the connection
        ' cannot overlap.
        SyncLock Me.basis
            ' The file is read into the decoder object first, and ladeSound then sends that
            ' decoder's data through basis.
            Me.decoder.readSoundFile(Me.SoundFile)
            Me.basis.ladeSound(Me.decoder)
        End SyncLock


    End Sub

    Private Sub int_ladeZPP_Fertig() Handles bwDecoderSound.RunWorkerCompleted
        ' RunWorkerCompleted fires even when DoWork threw, so the state always returns to
        ' DecoderGefundnen.
        Me._momAktivität = State_e.DecoderGefundnen
        Me.setSomethingChanged()
    End Sub

#End Region
#Region "CV changing"

    Public Function LoadCodeEinspielen(ByVal CV260 As Byte, ByVal CV261 As Byte, ByVal CV262 As Byte, ByVal CV263 As Byte) As Boolean
        ' Passes the four bytes CV260 to CV263 straight to basis.LoadCode with no state check and
        ' returns its result.
        Return Me.basis.LoadCode(CV260, CV261, CV262, CV263)
    End Function


#End Region
#Region "readCVs"
    Private WithEvents bwDecoderReadCVs As New System.ComponentModel.BackgroundWorker
    Private cvzpp As String
    '--Lese cvs ein zpp datei --> der basis und dann nach zirc
    Public Function ReadCVs(ByVal file As String) As Boolean
        ' The path is stored before the guard, so a refused call still replaces the path kept from
        ' an earlier call.
        cvzpp = file
        Log_c.writeALog("lese alle CVs")
        If Not Me.CurrentAction = State_e.DecoderGefundnen Then
            Log_c.writeALog("ActionsEnum stimmt nicht!!")
            Return False
        End If
        Me._momCanAdr = 0
        Me._momAktivität = State_e.leseCVs
        ' The worker reads all CVs into decoder, and int_readCVs_Fertig writes them to cvzpp
        ' afterwards.
        Me.bwDecoderReadCVs.RunWorkerAsync()
        Me.setSomethingChanged()
    End Function
    ''' <summary>
    ''' Written on the worker thread and read in the completion handler, which runs only after
    ''' DoWork has ended.
    ''' </summary>
    Private cvAuslesenErfolgreich As Boolean

    Private Sub int_readCVs() Handles bwDecoderReadCVs.DoWork
        Me._momCanAdr = 0
        SyncLock Me.basis
            Me.cvAuslesenErfolgreich = Me.basis.read_all_CV(Me.decoder)
        End SyncLock
    End Sub

    Private Sub int_readCVs_Fertig() Handles bwDecoderReadCVs.RunWorkerCompleted
        ' When reading fails, no file is written, and the decoder is ready for the next action.
        Me._momAktivität = State_e.DecoderGefundnen
        Me.setSomethingChanged()
        If Not Me.cvAuslesenErfolgreich = True Then Exit Sub
        ' On success the decoder is written to the same path that was given to ReadCVs.
        Me.writeDecoderCVToZPP(Me.cvzpp)
        MsgBox("Datei erfolgteich geschreiben " & Me.cvzpp, MsgBoxStyle.Information)
    End Sub

    Public Sub writeDecoderCVToZPP(ByVal path As String)
        ' Requires a decoder found earlier; writeSoundFile writes the decoder's content to path,
        ' and it serves both the sound and the CV data here.
        Me.decoder.writeSoundFile(path)
    End Sub
#End Region
#Region "int"
    Private Sub int_FahrpultGefunden(ByVal empstream() As Byte) Handles basis.Fahrpult_gefunden
        'Es wurde ein Fahrpult gefunden
        Dim device_daten As New Device_c.daten_s
        device_daten.SW_hauptNr = CStr(empstream(3))
        device_daten.SW_unterNr = CStr(empstream(4))
        ' Example: a frame starting 35, any byte, 7, 5, 30 stores a handheld of type MX31 in
        ' device(7) with version parts 5 and 30.
        device_daten.CanNr = empstream(2)
        device_daten.SW_emp = 0
        ' Codes 35, 36, 34 and 33 select the four handheld types; any other code stores nothing
        ' but still flags a new device below.
        Select Case empstream(0)
            Case 35
                device_daten.typ = Device_c.DeviceType.MX31
                Log_c.writeALog("MX31 gefunden")
                Me.device(device_daten.CanNr) = New MX31x_MXFU_MX21_c(device_daten)
            Case 36
                Log_c.writeALog("MX31ZL gefunden")
                device_daten.typ = Device_c.DeviceType.MX31ZL
                Me.device(device_daten.CanNr) = New MX31x_MXFU_MX21_c(device_daten)
            Case 34
                device_daten.typ = Device_c.DeviceType.MXFU
                Log_c.writeALog("MX31FU gefunden")
                Me.device(device_daten.CanNr) = New MX31x_MXFU_MX21_c(device_daten)
            Case 33
                device_daten.typ = Device_c.DeviceType.MX21
                ' For code 33 the main version comes from byte 4 and the sub version is 0, unlike
                ' the other types.
                device_daten.SW_hauptNr = CStr(empstream(4))
                device_daten.SW_unterNr = CStr(0)
                Log_c.writeALog("MX21 gefunden")
                Me.device(device_daten.CanNr) = New MX31x_MXFU_MX21_c(device_daten)
        End Select
        Me.setNewDeviceFound()

    End Sub

    Private Sub int_DecoderGefunden(ByVal typ As String, ByVal cvlen As Integer, ByVal sound As Boolean, ByVal cv_coll As Microsoft.VisualBasic.Collection, ByVal Decoder_Startbyte As Integer) Handles basis.Decoder_gefunden_

        ' Raised by basis during a decoder search; replacing decoder here is what
        ' int_decoderSucheFertig checks afterwards.
        Me._momAktivität = State_e.DecoderGefundnen
        Me.decoder = New Decoder_c(typ, cvlen, sound, cv_coll, Decoder_Startbyte)
        Me.setNewDeviceFound()


    End Sub
#End Region
#Region "sucheFahrpulte"
    Private Sub int_geraetesuchefertig() Handles basis.suche_fahrpult
        'Das Suchen der Fahrpulte ist Abgeschlossen
        Me._momAktivität = State_e.FahrpulteSucheAbgeschlossen
        Me.setSomethingChanged()
        Me.fahrpultweitersuchen()
    End Sub

    ''' <summary>
    ''' Pending search flags used by fahrpultweitersuchen; mx31zlsuchen starts True, so the first
    ''' finished search triggers one MX31ZL search unless sucheFahrpult has changed the flag.
    ''' </summary>
    Private mx31suchen As Boolean = False
    Private mx21suchen As Boolean = False
    Private mx31zlsuchen As Boolean = True
    Private mxfusuchen As Boolean = False

    ''' <summary>
    ''' Stores which types to search and starts the first search; the rest run one after another as
    ''' each suche_fahrpult event arrives.
    ''' </summary>
    Public Sub sucheFahrpult(ByVal mx31 As Boolean, ByVal mx21 As Boolean, ByVal mx31zl As Boolean, ByVal mxfu As Boolean)
        Me.mx31suchen = mx31
        Me.mx21suchen = mx21
        Me.mx31zlsuchen = mx31zl
        Me.mxfusuchen = mxfu

        Me.fahrpultweitersuchen()

    End Sub

    ''' <summary>
    ''' Starts at most one search per call, in the order MX31, MX21, MXFU, MX31ZL, and clears that
    ''' flag even when the search refuses to start. Example: sucheFahrpult(True, False, True, False)
    ''' searches MX31, then MX31ZL on its completion, then finds nothing pending and stays in
    ''' FahrpulteSucheAbgeschlossen.
    ''' </summary>
    Private Sub fahrpultweitersuchen()
        If Me.mx31suchen = True Then
            Me.SucheMX31()
            Me.mx31suchen = False
            Exit Sub
        End If
        If Me.mx21suchen = True Then
            Me.SucheMX21()
            Me.mx21suchen = False
            Exit Sub
        End If
        If Me.mxfusuchen = True Then
            Me.SucheMXFU()
            Me.mxfusuchen = False
            Exit Sub
        End If
        If Me.mx31zlsuchen = True Then
            Me.SucheMX31ZL()
            Me.mx31zlsuchen = False
            Exit Sub
        End If
    End Sub
#End Region
    Private Sub int_tryClosePort()
        '--Versuche alten Port zu Schließen, neuen Port bereistellen
        Log_c.writeALog("TryCast to close Port")
        Try
            Me.basis.ClosePort()
        Catch ex As Exception

        End Try

    End Sub


    Public Function DBabgleich() As Boolean
        ' Matches the database against the firmware directory from DataPool_c and always returns
        ' True.
        Log_c.writeALog("DBabgleich")
        DBManager.GetInstance.DBAbgleich(DataPool_c.getFWDir)
        Return True
    End Function

    ''' <summary>
    ''' Carries the installer path, the running version and the newer version, each as padded
    ''' two-digit parts.
    ''' </summary>
    Public Delegate Sub ZIRCUpdateEventHandler(ByVal installerPfad As String, ByVal currendVersion As String, ByVal newVersion As String)
    Public Event ZIRCUpdate As ZIRCUpdateEventHandler

    Private Sub int_Neustart(ByVal installerPfad As String, ByVal newVersion As String)
        ' The major part is padded too, so running version 3.4.2 is sent as 03.04.02, while
        ' getVersion shows 3.04.02.
        RaiseEvent ZIRCUpdate(installerPfad, My.Settings.VersionHnr.ToString("00") & "." & My.Settings.VersionNnr.ToString("00") & "." & My.Settings.VersionRev.ToString("00"), newVersion)
    End Sub

    Public Sub CheckNewZIRC()
        ' Compares the newest database version with the settings part by part; the three
        ' conditions exclude each other, so at most one update event is raised. Example: running
        ' 3.04.02 with newest 3.05.00 fails the first test and passes the second.
        Try
            Dim newVersion As LorroLia.ZIMOSWDBDataSet.SWVersionRow = DBManager.GetInstance.getNewestSW("ZIRC")
            If newVersion.Hnr > My.Settings.VersionHnr Then
                int_Neustart(DataPool_c.getFWDir & "\" & newVersion.FileLink, newVersion.Hnr.ToString("00") & "." & newVersion.Nnr.ToString("00") & "." & newVersion.Rev.ToString("00"))
            End If

            If newVersion.Hnr = My.Settings.VersionHnr And newVersion.Nnr > My.Settings.VersionNnr Then
                int_Neustart(DataPool_c.getFWDir & "\" & newVersion.FileLink, newVersion.Hnr.ToString("00") & "." & newVersion.Nnr.ToString("00") & "." & newVersion.Rev.ToString("00"))
            End If
            If newVersion.Hnr = My.Settings.VersionHnr And newVersion.Nnr = My.Settings.VersionNnr And newVersion.Rev > My.Settings.VersionRev Then
                int_Neustart(DataPool_c.getFWDir & "\" & newVersion.FileLink, newVersion.Hnr.ToString("00") & "." & newVersion.Nnr.ToString("00") & "." & newVersion.Rev.ToString("00"))
            End If
        Catch ex As Exception
            ' Any exception from the lookup or the comparisons ends here with an information
            ' message, and no event is raised.
            MsgBox("Keine ZIRC Version in DB...", MsgBoxStyle.Information)

        End Try
    End Sub
End Class
