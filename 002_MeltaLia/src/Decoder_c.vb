' Represents a decoder device built from a set of CV values read out of it, kept in a
' DatenHandlingSound store that most members forward to. The constructor copies each CV into that
' store and takes the software version from CVs 7 and 65. The default property exposes single CVs,
' and the file methods read and write CV sets and sound data through the same store. Small helpers
' convert integers and strings to byte arrays.
Imports LorroLia
Public Class Decoder_c : Inherits Device_c

#Region "Variablendeklaration"
    Friend zpp As New DatenHandlingSound

    Private Startbyte_ As Integer
    Const CVoffsetSound As Integer = 512
    Private Sound_ As Boolean = False

    Private CV_len_ As Integer

    Public ReadOnly Property Startbyte() As Integer
        Get
            Return Startbyte_
        End Get
    End Property


#End Region
#Region "Konstruktoren"
    Sub New()

    End Sub
    ''' <summary>
    ''' The start byte, CV length and sound flag are kept only for the read-only properties below.
    ''' </summary>
    Sub New(typ As String, cvlen As Integer, sound As Boolean, cvColl As Microsoft.VisualBasic.Collection, Decoder_Startbyte As Integer)
        MyBase.New()
        'Interface Ausgelesene CVs
        Startbyte_ = Decoder_Startbyte

        CV_len_ = cvlen
        myTypStr = typ
        myTyp = Device_c.DeviceType.Decoder
        Me.Sound_ = sound


        ' A later CV with the same number overwrites an earlier one in the store.
        For Each cv As CV_c In cvColl
            zpp.CV_Value(cv.Number) = cv.Value
        Next
        'Jetzt sollten noch die CVs 7 und  65  für die Software-Version ausgelesen und gesetzt werden

        Try
            mySW_hauprNr = zpp.CV_Value(7)
            mySW_nebenNr = zpp.CV_Value(65)
        Catch ex As Exception
        End Try


    End Sub
#End Region

    Public ReadOnly Property isSoundDecoder()
        Get
            isSoundDecoder = Sound_
        End Get
    End Property
    Public ReadOnly Property EEgröße() As Integer
        Get
            Return CV_len_
        End Get
    End Property
    Friend Function readSoundFile(ByVal pfad As String) As Object
        Return zpp.readSoundFile(pfad)
    End Function
    Friend Sub writeSoundFile(ByVal pfad As String)
        zpp.writeSoundFile(pfad)
    End Sub

#Region "Subs und Funktionen"
    Private Function CV_Wert(CV_nummer As Integer) As Byte

        CV_Wert = zpp.CV_Value(CV_nummer)
    End Function
    ''' <summary>
    ''' As the default property, it lets callers write decoder(n) to get CV n from the store.
    ''' </summary>
    Default Public ReadOnly Property getCV(CVnum As Integer) As CV_c
        Get

            getCV = zpp.getCV(CVnum)
        End Get
    End Property

    ''' <summary>
    ''' Linear search through the sound names, returning the first match. When nothing matches,
    ''' isEmpty is set to True and a placeholder text is returned instead of Nothing.
    ''' </summary>
    Private Function getname(ByVal index As Integer, ByRef isEmpty As Boolean) As String
        For Each a As DatenHandlingSound.SoundNamen_s In zpp.SoundNamen
            If a.index = index Then
                isEmpty = False
                Return a.name
            End If
        Next
        isEmpty = True

        Return "Kein Sound zugewiesen"
    End Function


    Friend Sub writeCVsetFile(ByVal setname As CV_c.CVsets, ByVal pfad As String)
        zpp.WriteCVsetToFile(setname, pfad)
    End Sub
    Friend Sub readCVsetFile(ByVal pfad As String, Optional ByVal override As Boolean = True)
        zpp.ReadCVsetfromFile(pfad, override)
    End Sub

    ''' <summary>
    ''' Splits the integer into its four bytes, least significant first, then reverses them to
    ''' big-endian order, so &amp;H01020304 yields {1, 2, 3, 4}.
    ''' </summary>
    Private Function HEX2DEC4(ByVal int As Integer) As Byte()
        Dim b(3) As Byte
        b(0) = 0
        b(1) = 0
        b(2) = 0
        b(3) = 0
        Dim c As Integer = &HFF
        b(0) = c And int
        int >>= 8
        b(1) = c And int
        int >>= 8
        b(2) = c And int
        int >>= 8
        b(3) = c And int
        int >>= 8
        Return reverse(b)
    End Function
    ''' <summary>
    ''' Builds a new array in reverse order and leaves the input unchanged.
    ''' </summary>
    Private Function reverse(ByVal data As Byte()) As Byte()

        Dim b(data.Length - 1) As Byte
        Dim z As Integer = data.Length - 1
        For i As Integer = 0 To data.Length - 1

            b(i) = data(z)
            z -= 1

        Next


        Return b
    End Function



    Private Function StrToByteArray(ByVal str As String) As Byte()
        ' Uses the system's default code page, so the bytes produced for non-ASCII characters
        ' depend on the machine.
        Return System.Text.Encoding.Default.GetBytes(str)
    End Function
#End Region

End Class
