' Holds the data the updater keeps per device: type, ID, colour, CAN number, software numbers, a
' progress value and a byte table that derived classes such as MX1_c fill with firmware rows
' before sending them. Read-only properties expose these fields. The type's display text comes
' from Description attributes read by reflection, except for decoders, whose text is kept in
' myTypStr. Update is a hook for derived classes to override, clearFWtemp resets the folder they
' extract firmware into, and UpdateFertig_ raises UpdateFertigEvent for listeners. EnumHelper
' gives the same description lookup for any enum, plus a category lookup.
Imports LorroLia.FileHandling
Imports System.IO
Imports System.Reflection
Imports System.ComponentModel
Public Class Device_c

    Protected Friend momFortschritt As Integer = 0

    ''' <summary>
    ''' Number of filled rows in UpdateArray.
    ''' </summary>
    Protected Friend UpdateArrayZeilenAnzahl As Integer = 0
    ''' <summary>
    ''' 30001 rows of 21 bytes each (indices 0-30000 and 0-20). MX1_c fills a temporary table of
    ''' this size, then ReDims this one to UpdateArrayZeilenAnzahl rows and copies that many rows
    ''' in, so the count must equal the rows actually written.
    ''' </summary>
    Protected Friend UpdateArray(30000, 20) As Byte


    'Abzulegende daten über das geräte

    Protected Friend myTyp As DeviceType
    Protected Friend myTypStr As String
    Protected Friend mygeräteID As Byte
    Protected Friend mycolor As Drawing.Color
    Protected Friend myCanNum As Int16
    Protected Friend mySW_hauprNr As Int16
    Protected Friend mySW_nebenNr As Int16
    Protected Friend mySwemp As String

    ''' <summary> Event um das Ende einen Updates zu melden. </summary>
    Public Event UpdateFertigEvent()


    Public Enum DeviceType
        <Description("Kein Gerät")> NON = 0
        <Description("HTML")> HTML = 1
        <Description("SYMEVAN")> SYMEVAN = 2
        <Description("MX1")> MX1 = 3
        <Description("MX12000")> MX1_2000 = 4
        <Description("MX1EC")> MX1EC = 5
        <Description("MX31ZLBasis")> MX31ZLBasis = 6
        <Description("MXFU")> MXFU = 7
        <Description("MX31FU")> MX31FU = 8
        <Description("MX31ZL")> MX31ZL = 9
        <Description("MX31")> MX31 = 10
        <Description("MX21")> MX21 = 11
        <Description("MXDecup")> MXDecup = 12
        <Description("Decoder")> Decoder = 13
        <Description("MX620")> MX620 = 14
        <Description("MX62")> MX62 = 15
        <Description("MX630")> MX630 = 16
        <Description("MX631")> MX631 = 17
        <Description("MX632")> MX632 = 18
        <Description("MX63")> MX63 = 19
        ''' <summary>
        ''' Shares the text "MX630" with MX630, so both types show the same name. Likewise MX1_2000
        ''' shows as "MX12000".
        ''' </summary>
        <Description("MX630")> MX630_P25K22 = 20
        <Description("MX640")> MX640 = 21
        <Description("MX642")> MX642 = 22
        <Description("MX643")> MX643 = 23
        <Description("MX646")> MX646 = 24
        <Description("MX647")> MX647 = 25
        <Description("MX64D")> MX64D = 26
        <Description("MX64H")> MX64H = 27
        <Description("MX64")> MX64 = 28
        <Description("MX69")> MX69 = 29
        <Description("MX690")> MX690 = 30
        <Description("MX82")> MX82 = 31
        <Description("MX680")> MX680 = 32
    End Enum

    Public Structure daten_s
        ''' <summary> Hauptsoftwarenummer. </summary>
        Dim SW_hauptNr As String
        ''' <summary> Nebensoftwarenummer. </summary>
        Dim SW_unterNr As String
        ''' <summary> Can Nummer der daten quelle </summary>
        Dim CanNr As Int16
        ''' <summary> Softwareemp der daten quelle </summary>
        Dim SW_emp As Object
        ''' <summary> Typ der daten quelle </summary>
        Dim typ As DeviceType
    End Structure

    Public ReadOnly Property getTypInText() As String
        Get
            'Wenn es sich um einen Decoder handelt, wird der Typ im
            'String Son dern im  Enum gespeichert.
            If myTyp = DeviceType.Decoder Then
                ' A decoder's model has no enum member of its own, so its text comes from myTypStr
                ' and not from the attribute.
                Return myTypStr
            End If

            ' Resolves to the shared GetDescription of this class, not the EnumHelper one.
            Return GetDescription(myTyp)
        End Get
    End Property
    Public ReadOnly Property getmomFortschrit() As Integer
        Get
            Return momFortschritt
        End Get
    End Property
    Public ReadOnly Property getTyp() As DeviceType
        Get
            Return myTyp
        End Get
    End Property
    Public ReadOnly Property getgeräteID() As Byte
        Get
            Return mygeräteID
        End Get
    End Property
    Public ReadOnly Property getCanNum() As Int16
        Get

            Return myCanNum
        End Get
    End Property
    Public ReadOnly Property getSWHauptNr() As Int16
        Get
            Return mySW_hauprNr
        End Get
    End Property
    Public ReadOnly Property getSWNebenNr() As Int16
        Get
            Return mySW_nebenNr
        End Get
    End Property
    Public ReadOnly Property getSWemp() As String
        Get
            Try
                Return mySwemp
            Catch e As Exception
                Return vbNullString
            End Try

        End Get
    End Property


    ''' <summary>
    ''' Derived classes replace this. MX1_c's override loads the firmware file and sends it.
    ''' </summary>
    Public Overridable Function Update() As Boolean
        'sollte nicht benötigt werden in diese form waird overwritten
        Return False
    End Function
    Public Shared Function GetDescription(ByVal value As [Enum]) As String
        ' Finds the enum field by its member name and reads its Description attribute. A member
        ' without one falls back to its name.
        Dim feldInfo As FieldInfo = value.GetType().GetField(value.ToString())
        Dim attributes() As DescriptionAttribute = _
            CType(feldInfo.GetCustomAttributes(GetType(DescriptionAttribute), _
            False), DescriptionAttribute())
        If attributes.Length > 0 Then
            Return attributes(0).Description
        End If
        Return value.ToString()
    End Function
    Protected Friend Sub clearFWtemp()
        Try
            ' Deleting FWtemp recursively removes any earlier extraction. If the delete throws,
            ' for example because the folder does not exist, the folder is created instead.
            Directory.Delete(FWDir & "\FWtemp", True)
        Catch ex As Exception
            Directory.CreateDirectory(FWDir & "\FWtemp")
        End Try
    End Sub
    ''' <summary>
    ''' Hier triggern wir das Event UpdateFertig
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateFertig_()
        ' With no handlers attached, RaiseEvent does nothing.
        RaiseEvent UpdateFertigEvent()
    End Sub

End Class
Friend Class isActivityAttribute
    Inherits System.Attribute
    Private ReadOnly isActivity_ As Integer

    Public Sub New(ByVal Activity As Boolean)
        isActivity_ = Activity

    End Sub
    Public Function isActivity() As Boolean

    End Function
End Class
Public Module EnumHelper
    Public Function GetDescription(ByVal en As [Enum]) As String

        Dim enumType As Type = en.GetType()

        Dim memInfo As MemberInfo() = enumType.GetMember(en.ToString())

        ' This guard lets a value with no named member, such as a cast number, fall through to
        ' ToString instead of reading attributes.
        If (Not (memInfo) Is Nothing AndAlso memInfo.Length > 0) Then

            Dim attrs As Object() = memInfo(0).GetCustomAttributes(GetType(DescriptionAttribute), False)

            If (Not (attrs) Is Nothing AndAlso attrs.Length > 0) Then

                Return DirectCast(attrs(0), DescriptionAttribute).Description

            End If

        End If

        Return en.ToString()

    End Function

    Public Function isActivity(ByVal en As [Enum]) As String

        Dim enumType As Type = en.GetType()
        Dim memInfo As MemberInfo() = enumType.GetMember(en.ToString())

        If Not memInfo Is Nothing AndAlso memInfo.Length > 0 Then
            ' Returns the text of the member's Category attribute if it has one.
            Dim attrs As Object() = memInfo(0).GetCustomAttributes(GetType(CategoryAttribute), False)

            If (Not (attrs) Is Nothing AndAlso attrs.Length > 0) Then
                Return DirectCast(attrs(0), CategoryAttribute).Category
            End If

        End If
        ' Without a Category attribute, a member named "A" yields True and any other member yields
        ' False. The String return type turns both into their text.
        If en.ToString() = "A" Then
            Return True
        End If
        Return False
    End Function
End Module
