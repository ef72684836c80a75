' Holds one image record of a ZSC file and converts it between the tagged text form and
' properties. The reading constructor consumes lines from a caller's TextReader up to "[/Image]",
' so successive records can be built from one stream. writetoZSC, helped by innerProp, writes the
' record back in a fixed tag order, including lines it did not recognise. CalcUIDs and calcImgType
' work on the picture named by File inside a folder given by the caller, filling CRC and the image
' type. GetDescription turns enum values into the text written after "Type=".
Imports System.IO
Public Class ZSCImg

    ''' <summary>
    ''' Starts as White, the enum's first member, and changes only when the Id ends in .1 or .2
    ''' (Black) or .5 or .6 (White).
    ''' </summary>
    Private _Backcolor As eBackcolor

    ''' <summary>
    ''' The description texts are what writetoZSC puts after "Type="; on reading, "Loco" and
    ''' "Unknown" both fall into the Select's Case Else and become Loco.
    ''' </summary>
    Enum eImgType
        <System.ComponentModel.Description("Loco")> Loco
        <System.ComponentModel.Description("Tacho")> Tacho
        <System.ComponentModel.Description("FX")> FX
        <System.ComponentModel.Description("Key")> Key
        <System.ComponentModel.Description("SysIcon")> SysIcon
        <System.ComponentModel.Description("Unknown")> Unknown
    End Enum

    Enum eBackcolor
        White
        Black
    End Enum

    Private _ID As String
    Private _SubId As Integer
    Private _Name As String
    Private _Autor As String
    Private _Country As String
    Private _Engine As String
    Private _Gauge As String
    Private _Type As String
    ''' <summary>
    ''' Info= may appear several times, so each line is kept in order and written back one per line.
    ''' </summary>
    Private _InfoColl As New List(Of String)
    Private _File As String
    Private _CRC As String
    Private _Value1 As String
    Private _Value2 As String
    Private _Value3 As String
    ''' <summary>
    ''' Lines the reader cannot match are kept verbatim here so that writing back does not drop
    ''' them.
    ''' </summary>
    Private _UnknownTagsColl As New List(Of String)
    Private _ImgType As eImgType

    Public Const TagID As String = "Id="
    Public Const TagName As String = "Name="
    Public Const TagAutor As String = "Autor="
    Public Const TagCountry As String = "Country="
    Public Const TagEngine As String = "Engine="
    Public Const TagGauge As String = "Gauge="
    Public Const TagType As String = "Type="
    Public Const TagInfo As String = "Info="
    Public Const TagFile As String = "File="
    Public Const TagCRC As String = "ImageCRC="
    ''' <summary>
    ''' These three tags carry no "=", so a line "Value1=120" stores "=120" in VMAX.
    ''' </summary>
    Public Const TagValue1 As String = "Value1"
    Public Const TagValue2 As String = "Value2"
    Public Const TagValue3 As String = "Value3"
    Public Const TagKommentar As String = "//"

    Public Property File As String
        Get
            Return _File
        End Get
        Set(value As String)
            _File = Value
        End Set
    End Property
    Public Property Id As String
        Get
            Return _ID
        End Get
        Set(value As String)
            _ID = value
        End Set
    End Property
    ''' <summary>
    ''' Set only by the reading constructor from the Id's decimal suffix; the other constructor
    ''' leaves it 0.
    ''' </summary>
    Public ReadOnly Property SubID As Integer
        Get
            Return _SubId
        End Get
    End Property
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property
    Public Property Autor As String
        Get
            Return _Autor
        End Get
        Set(value As String)
            _Autor = value
        End Set
    End Property
    Public Property Country As String
        Get
            Return _Country
        End Get
        Set(value As String)
            _Country = value
        End Set
    End Property
    Public Property Engine As String
        Get
            Return _Engine
        End Get
        Set(value As String)
            _Engine = Value
        End Set
    End Property
    Public Property Gauge As String
        Get
            Return _Gauge
        End Get
        Set(value As String)
            _Gauge = value
        End Set
    End Property
    Public Property Type As String
        Get
            Return _Type
        End Get
        Set(value As String)
            _Type = value
        End Set
    End Property
    Public Property Backcolor As eBackcolor
        Get
            Return _Backcolor
        End Get
        Set(value As eBackcolor)
            _Backcolor = value
        End Set
    End Property


    Public Property CRC As String
        Get
            Return _CRC
        End Get
        Set(value As String)
            _CRC = value
        End Set
    End Property

    ''' <summary>
    ''' VMAX, LüP and Gewicht are backed by the Value1 to Value3 fields and written under those
    ''' tags.
    ''' </summary>
    Public Property VMAX As String
        Get
            Return _Value1
        End Get
        Set(value As String)
            _Value1 = value
        End Set
    End Property

    Public Property LüP As String
        Get
            Return _Value2
        End Get
        Set(value As String)
            _Value2 = value
        End Set
    End Property

    Public Property Gewicht As String
        Get
            Return _Value3
        End Get
        Set(value As String)
            _Value3 = value
        End Set
    End Property
    Public ReadOnly Property ImgType As eImgType
        Get
            Return _ImgType
        End Get
    End Property

    Private Function ChekStrLength(str As String, maxLenght As Integer) As Boolean
        If str.Length <= maxLenght Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The Integer ID becomes text in _ID; SubId stays 0 and type and backcolor keep their defaults
    ''' (Loco, White), so writing gives e.g. "Id=42.0" and "Type=Loco".
    ''' </summary>
    Sub New(File As String, name As String, ID As Integer)
        _File = File
        _Name = name
        _ID = ID
    End Sub

    ''' <summary>
    ''' Reads until the "[/Image]" line or end of stream (ReadLine returning Nothing), leaving the
    ''' reader just after the record for the next one.
    ''' </summary>
    Sub New(ByRef reader As TextReader)
        Dim str As String = ""

        Dim suffix As String
        Dim mypos As Integer = 0
        While Not (str = "[/Image]")
            str = reader.ReadLine()
            If str Is Nothing Then
                Exit While
            End If

            ' Worked case "Id=6007.5": the suffix check gives White and SubId 5, mypos is 4, the
            ' suffix "5" parses to 5, and Id becomes "6007".
            If str Like "Id=*" Then
                Id = str.Replace(TagID, "")
                If Id Like "6007*" Then
                    Threading.Thread.Sleep(1)
                End If

                ' Other suffixes, e.g. ".3", set SubId through the parse below but leave Backcolor
                ' as it was.
                If Id Like "*.1" Then
                    Backcolor = eBackcolor.Black
                    _SubId = 1
                ElseIf Id Like "*.2" Then
                    Backcolor = eBackcolor.Black
                    _SubId = 2
                ElseIf Id Like "*.5" Then
                    Backcolor = eBackcolor.White
                    _SubId = 5
                ElseIf Id Like "*.6" Then
                    Backcolor = eBackcolor.White
                    _SubId = 6
                End If
                mypos = Id.IndexOf(".")
                ' An Id without a suffix stays whole and keeps its SubId.
                If mypos < 0 Then mypos = Id.Length

                Try
                    suffix = Id.Substring(mypos + 1, Id.Length - mypos - 1)
                    _SubId = Convert.ToInt32(suffix)
                Catch ex As Exception

                End Try
                Id = Id.Substring(0, mypos)
            ElseIf str Like "Name=*" Then
                Name = str.Replace(TagName, "")
                If Name = "test" Then
                    Threading.Thread.Sleep(1)
                End If


            ElseIf str Like "File=*" Then
                File = str.Replace(TagFile, "")
            ElseIf str Like "Name=*" Then
                Name = str.Replace(TagName, "")
            ElseIf str Like "Autor=*" Then
                Autor = str.Replace(TagAutor, "")
            ElseIf str Like "Country=*" Then
                Country = str.Replace(TagCountry, "")
            ElseIf str Like "Engine=*" Then
                Engine = str.Replace(TagEngine, "")
            ElseIf str Like "Gauge=*" Then
                Gauge = str.Replace(TagGauge, "")
            ElseIf str Like "Type=*" Then
                Type = str.Replace(TagType, "")
                ' Only these exact spellings are recognised; anything else, such as "tacho" or
                ' "Unknown", becomes Loco.
                Select Case Type
                    Case "SysIcon"
                        _ImgType = eImgType.SysIcon
                    Case "Tacho"
                        _ImgType = eImgType.Tacho
                    Case "TACHO"
                        _ImgType = eImgType.Tacho
                    Case "Key"
                        _ImgType = eImgType.Key
                    Case "KEY"
                        _ImgType = eImgType.Key
                    Case "FX"
                        _ImgType = eImgType.FX
                    Case Else
                        _ImgType = eImgType.Loco
                End Select
            ElseIf str Like "Value1*" Then
                VMAX = str.Replace(TagValue1, "")
            ElseIf str Like "Value2*" Then
                LüP = str.Replace(TagValue2, "")
            ElseIf str Like "Value3*" Then
                Gewicht = str.Replace(TagValue3, "")
            ElseIf str Like "ImageCRC=*" Then
                CRC = str.Replace(TagCRC, "")
            ElseIf str Like "Info=*" Then
                _InfoColl.Add(str.Replace(TagInfo, ""))

            ElseIf str Like TagKommentar & "*" Then
                'kommentar

            ElseIf str = "[/Image]" Then

            Else
                _UnknownTagsColl.Add(str)
            End If


        End While
        ' The string Id is compared as a number, so a Loco with Id "120" turns Unknown while
        ' "6007" stays Loco; a record with no Type line starts as Loco and is checked the same
        ' way.
        If (ImgType = eImgType.Loco And Id < 999) Then
            _ImgType = eImgType.Unknown
        End If

    End Sub

    ''' <summary>
    ''' The Id is rejoined with SubID, e.g. "6007" and 5 give "Id=6007.5". The closing "[/Image]" is
    ''' what the reading constructor stops at.
    ''' </summary>
    Public Sub writetoZSC(ByRef filewriter As TextWriter)
        With filewriter
            .WriteLine("//----------------------" & vbTab & Name)
            .WriteLine("[Image]")
            .WriteLine(TagType & GetDescription(ImgType))
            .WriteLine(TagID & Id.ToString() & "." & SubID.ToString())

            innerProp(filewriter)
            .WriteLine(TagAutor & Autor)
            .WriteLine(TagCountry & Country)
            .WriteLine(TagEngine & Engine)


            .WriteLine(TagGauge & Gauge)
            ' The values keep their "=", so they are written straight after their tags.
            If VMAX <> "" Then .WriteLine(TagValue1 & VMAX)
            If LüP <> "" Then .WriteLine(TagValue2 & LüP)
            If Gewicht <> "" Then .WriteLine(TagValue3 & Gewicht)
            .WriteLine(TagCRC & CRC)
            ' Only the file name is written; any directory part of File is dropped.
            .WriteLine(TagFile & System.IO.Path.GetFileName(File))
            .WriteLine("[/Image]")

        End With
    End Sub


    Private Sub innerProp(ByRef filewriter As TextWriter)
        With filewriter

            .WriteLine(TagName & Name)
            If Name = "test" Then
                Threading.Thread.Sleep(1)
            End If

            For Each str As String In _InfoColl
                .WriteLine(TagInfo & str)
            Next
            ' The markers start with "//", so the reader skips them and only the tags between them
            ' return to the unknown list.
            .WriteLine("//Begin Unknown Tags")
            For Each str As String In _UnknownTagsColl
                .WriteLine(str)
            Next
            .WriteLine("//End Unknown Tags")


        End With
    End Sub

    Public Sub CalcUIDs(ByVal PicPath As String)
        ' The folder and File are joined with a backslash, and CRC is replaced by the result,
        ' which is "0" when hashing fails.
        CRC = CalcUID(PicPath & "\" & File)
    End Sub

    Public Sub calcImgType(ByVal PicPath As String)
        If System.IO.File.Exists(System.IO.Path.Combine(PicPath, File)) Then

            Dim ptemp As System.Drawing.Image = System.Drawing.Image.FromFile(System.IO.Path.Combine(PicPath, File))
            ' The size bands are tested in order: 120x120 gives Tacho, 150x50 keeps the current
            ' type, 250x90 gives Loco, and larger images keep their type.
            If ptemp.Width < 135 And ptemp.Height < 135 Then
                _ImgType = eImgType.Tacho
            ElseIf ptemp.Width < 160 And ptemp.Height < 60 Then


            ElseIf ptemp.Width < 290 And ptemp.Height < 100 Then
                _ImgType = eImgType.Loco
            End If
            ' Releases the picture, which Image.FromFile keeps open until the image is disposed.
            ptemp.Dispose()
        End If
    End Sub


    ''' <summary>
    ''' The stream is opened read-only with read sharing. On any exception, Return 0 is converted to
    ''' the string "0".
    ''' </summary>
    Private Function CalcUID(ByVal str As String) As String
        Try
            Dim fs As New System.IO.FileStream(str, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read, 8192)
            Dim result As String = CRC32.GetCrc32String(fs)
            fs.Close()

            Return result
        Catch ex As Exception

            Return 0
        End Try


    End Function


    Public Shared Function GetDescription(ByVal value As [Enum]) As String
        ' The enum member is looked up by name to read its Description attribute; members without
        ' one, such as eBackcolor values, fall back to ToString.
        Dim fi As Reflection.FieldInfo = value.GetType().GetField(value.ToString())

        Dim attributes As System.ComponentModel.DescriptionAttribute() = DirectCast(fi.GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False), System.ComponentModel.DescriptionAttribute())

        If attributes.Length > 0 Then
            Return attributes(0).Description
        Else
            Return value.ToString()
        End If
    End Function

End Class
