''' <summary>
''' Holds one locomotive record and converts it to and from a line-based text format of "key=value"
''' lines inside a "[Loco]" block, with nested "[Fx]", "[Tacho]" and "[Decoder]" blocks. The reader
''' constructor walks the block line by line and hands each nested block to a helper that reads it
''' up to its closing tag. If the block gave no FxMax, it then works one out from the protocol.
''' writetoZSC writes the same keys back, with function blocks only for slots below Fxmax that have
''' a defined mode. Instances sort by Name.
''' </summary>
Public Class ZSCLoco
    Implements IComparable(Of ZSCLoco)
    ''' <summary>
    ''' One function slot. Kommentar keeps a "//" line from its [Fx] block so it can be written
    ''' back, and Mode NotDefined marks the slot as empty for writeFx.
    ''' </summary>
    Public Structure FX_s
        Dim Kommentar As String
        Public Mode As Mode_e
        Public Imag As Integer
    End Structure

    ''' <summary>
    ''' DCC_128 is the first member and so value 0. A new instance, or a TSE line that no branch
    ''' recognizes, leaves the protocol as DCC_128.
    ''' </summary>
    Public Enum TSE_e
        DCC_128
        DCC_14
        DCC_28
        MM1_14
        MM2_14
        MFX
    End Enum

    ''' <summary>
    ''' writeFx prints Switch and Pulse via ToString, and readFX maps "Switch" and any "Pul..." text
    ''' back, so these two modes round-trip.
    ''' </summary>
    Public Enum Mode_e
        NotDefined
        [Switch]
        Pulse
    End Enum

    Private _TSE As TSE_e
    Private _Fxmax, _Adresse As Integer
    Private _Name As String
    Private _FahrzeugImagnum As Integer
    Private _ArtNr As String
    Private _SpeedFwd, _SpeedRev, _SpeedRng As Integer
    Private _SystemAZ, _SystemBZ, _DecoderAZ, _DecoderBZ As Integer
    ''' <summary>
    ''' Bounds 0 to 31 give 32 slots, indexed directly by the function number from "Num=". Any
    ''' number outside that range throws when stored or read.
    ''' </summary>
    Private _FX(31) As FX_s
    Private _TachoDesign As String
    Private _Decoder As String

    Public Property TSE As TSE_e
        Get
            Return _TSE
        End Get
        Set(value As TSE_e)
            _TSE = value
        End Set
    End Property

    Public Property Fxmax As Integer
        Get
            Return _Fxmax
        End Get
        Set(value As Integer)
            _Fxmax = value
        End Set
    End Property

    Public Property Adresse As Integer
        Get
            Return _Adresse
        End Get
        Set(value As Integer)
            _Adresse = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            ' Values of 63 characters or more are silently dropped and the old name is kept. A
            ' Nothing value throws inside is63chars.
            If is63chars(value) Then
                _Name = value
            End If
        End Set
    End Property

    Public Property FahrzeugImagnum As Integer
        Get
            Return _FahrzeugImagnum
        End Get
        Set(value As Integer)
            _FahrzeugImagnum = value
        End Set
    End Property

    Public Property ArtNr As String
        Get
            Return _ArtNr
        End Get
        Set(value As String)
            If is63chars(value) Then
                _ArtNr = value
            End If
        End Set
    End Property

    Public Property SpeedFwd As Integer
        Get
            Return _SpeedFwd
        End Get
        Set(value As Integer)
            _SpeedFwd = value
        End Set
    End Property

    Public Property SpeedRev As Integer
        Get
            Return _SpeedRev
        End Get
        Set(value As Integer)
            _SpeedRev = value
        End Set
    End Property

    Public Property SpeedRng As Integer
        Get
            Return _SpeedRng
        End Get
        Set(value As Integer)
            _SpeedRng = value
        End Set
    End Property

    Public Property SystemAZ As Integer
        Get
            Return _SystemAZ
        End Get
        Set(value As Integer)
            _SystemAZ = value
        End Set
    End Property

    Public Property SystemBZ As Integer
        Get
            Return _SystemBZ
        End Get
        Set(value As Integer)
            _SystemBZ = value
        End Set
    End Property

    Public Property DecoderAZ As Integer
        Get
            Return _DecoderAZ
        End Get
        Set(value As Integer)
            _DecoderAZ = value
        End Set
    End Property

    Public Property DecoderBZ As Integer
        Get
            Return _DecoderBZ
        End Get
        Set(value As Integer)
            _DecoderBZ = value
        End Set
    End Property

    ''' <summary>
    ''' This is the default indexer, so loco(3) reads or sets the mode of function 3. The index goes
    ''' straight into _FX, so it must be 0 to 31.
    ''' </summary>
    Default Public Property FX_Mode(nummer As Integer) As Mode_e
        Get
            Return _FX(nummer).Mode
        End Get
        Set(value As Mode_e)
            _FX(nummer).Mode = value
        End Set
    End Property

    Public Property FX_Image(nummer As Integer) As Integer
        Get
            Return _FX(nummer).Imag
        End Get
        Set(value As Integer)
            _FX(nummer).Imag = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text but exposed as a number. The setter stores the decimal text of an Integer, and
    ''' the getter converts it back with CInt.
    ''' </summary>
    Public Property TachoDesign As Integer
        Get
            Return CInt(_TachoDesign)
        End Get
        Set(value As Integer)
            _TachoDesign = CStr(value)
        End Set
    End Property

    Public Property DecoderName As String
        Get
            Return _Decoder
        End Get
        Set(value As String)
            _Decoder = value
        End Set
    End Property

    ''' <summary>
    ''' Lists the function counts offered for the current protocol. For example, DCC_28 gives {4, 8,
    ''' 12, 20, 28} and MFX gives {32, 16}. The constructor's FxMax guess uses the same DCC steps.
    ''' </summary>
    Public ReadOnly Property getpossibleFxMax As Object()
        Get

            Dim ret As New Collection
            If (_TSE = TSE_e.DCC_14) Or (_TSE = TSE_e.DCC_28) Or (_TSE = TSE_e.DCC_128) Then
                ret.Add(4)
                ret.Add(8)
                ret.Add(12)
                ret.Add(20)
                ret.Add(28)
            ElseIf _TSE = TSE_e.MM1_14 Then
                ret.Add(1)
            ElseIf _TSE = TSE_e.MM2_14 Then
                ret.Add(4)
            ElseIf _TSE = TSE_e.MFX Then
                ret.Add(32)
                ret.Add(16)
            Else
                ret.Add(1)
            End If

            ' Collection is 1-based, so array slot i takes Item(i + 1). With five DCC entries the
            ' array runs 0 to 4.
            Dim retarr(ret.Count - 1) As Object
            For i = 0 To ret.Count - 1
                retarr(i) = ret.Item(i + 1)
            Next
            Return retarr
        End Get
    End Property

    ''' <summary>
    ''' Both bounds are exclusive, so value 5 with min 5 returns False.
    ''' </summary>
    Private Function WerteBereichInt(ByVal value As Integer, ByVal min As Integer, ByVal max As Integer) As Boolean
        If (value > min) And (value < max) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Returns True for lengths 0 to 62.
    ''' </summary>
    Private Function is63chars(str As String) As Boolean
        If str.Length < 63 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Each line is matched against Like patterns anchored at the line start. A "[Loco]" line
    ''' matches none and is ignored. Parsing stops after "[/Loco]" or at end of input, leaving the
    ''' reader just past the block.
    ''' </summary>
    Public Sub New(ByVal reader As IO.TextReader)
        'Öffne loco block und lese großteil
        Dim line As String = ""
        Dim fxcounter As Integer = 0
        Do
            line = reader.ReadLine
            ' Each line has its own Try. A bad number such as "Addr=abc" is skipped, the loop goes
            ' on with the next line, and that field keeps its earlier value.
            Try
                ' The suffix patterns end at the step count, so "TSE=DCC.128" matches only the
                ' DCC.128 branch and not DCC.14. MFX is matched anywhere in the line.
                If line Like "TSE=*" Then
                    If line Like "*DCC.14" Then
                        TSE = TSE_e.DCC_14
                    ElseIf line Like "*DCC.28" Then
                        TSE = TSE_e.DCC_28
                    ElseIf line Like "*DCC.128" Then
                        TSE = TSE_e.DCC_128
                    ElseIf line Like "*MM1.14" Then
                        TSE = TSE_e.MM1_14
                    ElseIf line Like "*MM2.14" Then
                        TSE = TSE_e.MM2_14
                    ElseIf line Like "*MFX*" Then
                        TSE = TSE_e.MFX
                    End If
                ElseIf line Like "Addr=*" Then
                    ' Removing the key text leaves only the value for Convert.ToInt32, which
                    ' throws on empty or non-numeric text.
                    Adresse = Convert.ToInt32(line.Replace("Addr=", ""))
                ElseIf line Like "Name=*" Then
                    Name = line.Replace("Name=", "")
                ElseIf line Like "Image=*" Then
                    FahrzeugImagnum = Convert.ToInt32(line.Replace("Image=", ""))
                ElseIf line Like "ArtNr=*" Then
                    ArtNr = line.Replace("ArtNr=", "")
                ElseIf line Like "SpeedFwd=*" Then
                    SpeedFwd = Convert.ToInt32(line.Replace("SpeedFwd=", ""))
                ElseIf line Like "SpeedRev=*" Then
                    SpeedRev = Convert.ToInt32(line.Replace("SpeedRev=", ""))
                ElseIf line Like "SpeedRng=*" Then
                    SpeedRng = Convert.ToInt32(line.Replace("SpeedRng=", ""))
                ElseIf line Like "System-AZ=*" Then
                    SystemAZ = Convert.ToInt32(line.Replace("System-AZ=", ""))
                ElseIf line Like "System-BZ=*" Then
                    SystemBZ = Convert.ToInt32(line.Replace("System-BZ=", ""))
                ElseIf line Like "Decoder-AZ=*" Then
                    DecoderAZ = Convert.ToInt32(line.Replace("Decoder-AZ=", ""))
                ElseIf line Like "Decoder-BZ=*" Then
                    DecoderBZ = Convert.ToInt32(line.Replace("Decoder-BZ=", ""))
                ElseIf line Like "AZ=*" Then
                    Dim az As Integer = Convert.ToInt32(line.Replace("AZ=", ""))
                    SystemAZ = az
                    DecoderAZ = az
                ElseIf line Like "BZ=*" Then
                    Dim bz As Integer = Convert.ToInt32(line.Replace("BZ=", ""))
                    SystemBZ = bz
                    DecoderBZ = bz
                ElseIf line Like "FxMax=*" Then
                    Fxmax = Convert.ToInt32(line.Replace("FxMax=", ""))
                ElseIf line = "[Fx]" Then
                    ' Keeps the highest function number read. It drives the FxMax guess below.
                    fxcounter = Math.Max(fxcounter, readFX(reader))
                ElseIf line = "[Tacho]" Then
                    readTacho(reader)
                ElseIf line = "[Decoder]" Then
                    readDecoder(reader)
                ElseIf line Like "//*" Then
                    'nothing to do
                End If
            Catch ex As Exception

            End Try
        Loop While line IsNot Nothing AndAlso line <> "[/Loco]"
        ' Only used when the file has no FxMax or gives 0. For DCC, the highest function F5 gives
        ' 8, F15 gives 20, and F27 or higher gives 28.
        If Fxmax = 0 Then
            If (_TSE = TSE_e.DCC_14) Or (_TSE = TSE_e.DCC_28) Or (_TSE = TSE_e.DCC_128) Then
                Select Case fxcounter
                    Case Is < 4
                        Fxmax = 4
                    Case Is < 8
                        Fxmax = 8
                    Case Is < 12
                        Fxmax = 12
                    Case Is < 20
                        Fxmax = 20
                    Case Else
                        Fxmax = 28
                End Select
            ElseIf _TSE = TSE_e.MM1_14 Then
                ' Non-DCC protocols get a fixed count equal to the first entry getpossibleFxMax
                ' offers for them, and fxcounter is ignored.
                Fxmax = 1
            ElseIf _TSE = TSE_e.MM2_14 Then
                Fxmax = 4
            ElseIf _TSE = TSE_e.MFX Then
                Fxmax = 32
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the reader up to "[/Fx]" before storing, so even a failing store keeps the outer loop
    ''' in step. fxnummer starts at 99, which is outside _FX, so a block without a usable Num makes
    ''' the store throw. The constructor's Try then drops that block and leaves fxcounter unchanged.
    ''' The returned number feeds the FxMax guess.
    ''' </summary>
    Private Function readFX(ByRef reader As IO.TextReader) As Integer
        Dim Line As String = ""
        Dim tmpFX As New FX_s
        Dim fxnummer As Integer = 99
        Do
            Line = reader.ReadLine
            Try
                If Line Like "Num=*" Then
                    fxnummer = Convert.ToInt32(Line.Replace("Num=", ""))
                ElseIf Line Like "Mode=*" Then
                    ' "Switch" must match exactly, but Pulse is matched by prefix, so "Pulse" or
                    ' "Pul" both give Pulse. Anything else gives NotDefined, which writeFx later
                    ' skips.
                    If Line.Replace("Mode=", "") = "Switch" Then
                        tmpFX.Mode = Mode_e.Switch
                    ElseIf Line.Replace("Mode=", "") Like "Pul*" Then
                        tmpFX.Mode = Mode_e.Pulse
                    Else
                        tmpFX.Mode = Mode_e.NotDefined
                    End If
                ElseIf Line Like "Image=*" Then
                    tmpFX.Imag = Convert.ToInt32(Line.Replace("Image=", ""))
                ElseIf Line Like "//*" Then
                    ' Replace drops every "//" in the line, not only the leading one. writeFx adds
                    ' a single "//" back.
                    tmpFX.Kommentar = Line.Replace("//", "")
                End If
            Catch ex As Exception

            End Try
        Loop While Line IsNot Nothing AndAlso Line <> "[/Fx]"
        _FX(fxnummer) = tmpFX
        Return fxnummer
    End Function

    Private Sub readTacho(ByRef reader As IO.TextReader)
        Dim line As String = ""
        Do
            line = reader.ReadLine
            Try
                If line Like "Design=*" Then
                    ' Text is assigned to the Integer property, so VB converts it. Non-numeric
                    ' text throws, is swallowed, and the previous design is kept.
                    TachoDesign = line.Replace("Design=", "")
                End If
            Catch ex As Exception

            End Try
        Loop While line IsNot Nothing AndAlso line <> "[/Tacho]"
    End Sub

    Private Sub readDecoder(ByRef reader As IO.TextReader)
        Dim line As String = ""
        Do
            line = reader.ReadLine
            Try
                If line Like "Name=*" Then
                    DecoderName = line.Replace("Name=", "")
                End If
            Catch ex As Exception

            End Try
        Loop While line IsNot Nothing AndAlso line <> "[/Decoder]"
    End Sub

    ''' <summary>
    ''' Key order mirrors what the constructor reads, and the reader ignores the "//--" section
    ''' lines. Only slots 0 to Fxmax-1 are written, so functions at or above Fxmax are not saved,
    ''' and an Fxmax above 32 makes _FX(i) throw.
    ''' </summary>
    Public Sub writetoZSC(ByRef writer As IO.StreamWriter)
        With writer
            .WriteLine("[Loco]")
            If TSE = TSE_e.DCC_14 Then
                .WriteLine("TSE=DCC.14")
            ElseIf TSE = TSE_e.DCC_28 Then
                .WriteLine("TSE=DCC.28")
            ElseIf TSE = TSE_e.DCC_128 Then
                .WriteLine("TSE=DCC.128")
            ElseIf TSE = TSE_e.MM1_14 Then
                .WriteLine("TSE=MM1.14")
            ElseIf TSE = TSE_e.MM2_14 Then
                .WriteLine("TSE=MM2.14")
            ElseIf TSE = TSE_e.MFX Then
                .WriteLine("TSE=MFX")
            End If

            .WriteLine("Addr=" & Adresse.ToString)
            .WriteLine("Name=" & Name)
            .WriteLine("Image=" & FahrzeugImagnum.ToString)
            .WriteLine("//--" & vbTab & "Lok Info")
            ' In VB a Nothing string equals "", so an unset ArtNr is skipped just like an empty
            ' one.
            If ArtNr <> "" Then .WriteLine("ArtNr=" & ArtNr)
            .WriteLine("//--" & vbTab & "Geschwindigkeiten")
            .WriteLine("SpeedFwd=" & SpeedFwd.ToString)
            .WriteLine("SpeedRev=" & SpeedRev.ToString)
            .WriteLine("SpeedRng=" & SpeedRng.ToString)
            .WriteLine("System-AZ=" & SystemAZ.ToString)
            .WriteLine("System-BZ=" & SystemBZ.ToString)
            .WriteLine("Decoder-AZ=" & DecoderAZ.ToString)
            .WriteLine("Decoder-BZ=" & DecoderBZ.ToString)
            .WriteLine("FxMax=" & Fxmax.ToString)
            .WriteLine("//--" & vbTab & "Lok Funktionen")
            For i = 0 To Fxmax - 1
                writeFx(_FX(i), i, writer)
            Next
            ' TachoDesign is an Integer here and Nothing means 0, so the block is written only for
            ' a non-zero design.
            If TachoDesign <> Nothing Then
                .WriteLine("[Tacho]")
                .WriteLine("Design=" & TachoDesign.ToString)
                .WriteLine("[/Tacho]")
            End If
            ' As with ArtNr, a Nothing or empty decoder name writes no block.
            If DecoderName <> "" Then
                .WriteLine("[Decoder]")
                .WriteLine("Name=" & DecoderName)
                .WriteLine("[/Decoder]")
            End If
            .WriteLine("[/Loco]")
        End With
    End Sub

    ''' <summary>
    ''' Slots with Mode NotDefined produce no output, so the written Num values can have gaps.
    ''' </summary>
    Private Sub writeFx(ByRef fx As FX_s, ByVal nummer As Integer, ByRef writer As IO.StreamWriter)
        With writer
            If fx.Mode <> Mode_e.NotDefined Then
                .WriteLine("[Fx]")
                .WriteLine("Num=" & nummer.ToString)
                .WriteLine("Mode=" & fx.Mode.ToString)
                .WriteLine("Image=" & fx.Imag.ToString)
                If fx.Kommentar <> "" Then .WriteLine("//" & fx.Kommentar)
                .WriteLine("[/Fx]")
            End If
        End With

    End Sub
    ''' <summary>
    ''' Only name and address are set. TSE stays DCC_128 and Fxmax stays 0, so writetoZSC writes no
    ''' function blocks until Fxmax is raised.
    ''' </summary>
    Public Sub New(ByVal nam As String, ByVal addr As Integer)
        Name = nam
        Adresse = addr
    End Sub

    ''' <summary>
    ''' The order is vehicle image, tacho design, then all 32 function images, giving 34 entries. A
    ''' slot whose image was never set adds 0.
    ''' </summary>
    Public Function getPiclist() As List(Of Integer)
        Dim ret As New List(Of Integer)
        ret.Add(FahrzeugImagnum)
        ret.Add(TachoDesign)
        For Each fx As FX_s In _FX
            ret.Add(fx.Imag)
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Both branches return the same culture-sensitive comparison of the names, so ties are not
    ''' broken further. A Nothing Name on this instance throws, while a Nothing name on obj makes
    ''' this instance compare greater.
    ''' </summary>
    Public Function CompareTo(obj As ZSCLoco) As Integer Implements IComparable(Of ZSCLoco).CompareTo
        Dim tmp As Integer = Name.CompareTo(obj.Name)
        If tmp <> 0 Then
            Return tmp
        Else
            Return Name.CompareTo(obj.Name)
        End If
    End Function
End Class
