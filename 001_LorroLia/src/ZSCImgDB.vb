' Keeps an in-memory list of ZSCImg pictures loaded from and saved to a tagged text file, made of
' "//" comment lines, a [FileInfo] block with a Content= line, and [Image] blocks. readZSC and
' newZSC set the working folder first, and the picture-level calls (CalcUIDs, calcImgType) rely on
' that folder. One picture at a time is "current"; edits go into _currendPic and are put back into
' Piclist by saveCurrendPic, which writeZSC and setPicActiv call before they act. Free picture IDs
' come from IDlist, which starts with 6000 to 9999 and shrinks through removeID.
Imports System.IO
Imports System.Drawing

Public Class ZSCImgDB
    ''' <summary>
    ''' Order matters: the current picture is moved to the end each time it is put back, so list
    ''' order changes as pictures are edited.
    ''' </summary>
    Private Piclist As New List(Of ZSCImg)
    Private _currendPic As ZSCImg
    ''' <summary>
    ''' The list entry that _currendPic replaces; saveCurrendPic and deleteCurrendPic remove this
    ''' reference from Piclist.
    ''' </summary>
    Private Lastpic As ZSCImg = Nothing
    Public Event currendPicChange()
    Private _workPath As String
    Private _PicPath As String
    ''' <summary>
    ''' IDs still free; checkID treats membership here as "available", and getNextID hands out the
    ''' smallest.
    ''' </summary>
    Private IDlist As New List(Of Integer)


    ''' <summary>
    ''' Accepted Content= values when reading; writeZSC always writes the first one.
    ''' </summary>
    Const expectedContend As String = "Image.Loco"
    Const expectedAlternativContend As String = "Image"
    Public Const TagSImage As String = "[Image]"
    Public Const TagEImage As String = "[/Image]"
    Public Const TagSFileInfo As String = "[FileInfo]"
    Public Const TagEFileInfo As String = "[/FileInfo]"
    Public Const TagDate As String = "Date="
    Public Const TagVersion As String = "Version="
    Public Const TagContent As String = "Content="
    Public Const TagKommentar As String = "//"

    ReadOnly Property WorkPath() As String
        Get
            Return _workPath
        End Get
    End Property
    ReadOnly Property PicPath() As String
        Get
            Return _PicPath
        End Get
    End Property

    ReadOnly Property getImgList() As List(Of ZSCImg)
        Get
            Return Piclist
        End Get
    End Property


    Property currendPic() As ZSCImg
        Get
            Return _currendPic
        End Get
        Set(ByVal Value As ZSCImg)
            ' Lastpic is set to the new value itself, so a later saveCurrendPic removes and
            ' re-adds this same object.
            _currendPic = Value
            Lastpic = Value
            ' The first entry with the same Name is replaced by the new object and moved to the
            ' end; the loop exits at once, so the list is not enumerated again after being
            ' changed.
            For Each act As ZSCImg In Piclist
                If act.Name = _currendPic.Name Then
                    Piclist.Remove(act)
                    Piclist.Add(_currendPic)
                    Exit For
                End If
            Next
            RaiseEvent currendPicChange()
        End Set
    End Property
    Sub setPicActiv(ByVal name As String)
        ' Commits the previously current picture before switching; if no entry matches name, the
        ' old current picture stays and the event is still raised.
        saveCurrendPic()
        For Each act As ZSCImg In Piclist
            If act.Name = name Then
                _currendPic = act
                Lastpic = act
                Exit For
            End If
        Next
        RaiseEvent currendPicChange()
    End Sub
    Public Sub saveCurrendPic()
        Try
            If Lastpic Is Nothing Then Exit Sub
            ' Removing then re-adding puts the current picture at the end; after deleteCurrendPic,
            ' _currendPic is Nothing, so nothing is added back.
            Piclist.Remove(Lastpic)
            If _currendPic IsNot Nothing Then
                Piclist.Add(_currendPic)
            End If
        Catch ex As Exception

        End Try

    End Sub
    Public Sub deleteCurrendPic()
        Try
            ' Lastpic is not cleared here, so a later save tries to remove the same,
            ' already-removed object, which simply finds nothing.
            If Lastpic Is Nothing Then Exit Sub
            Piclist.Remove(Lastpic)
            _currendPic = Nothing
        Catch ex As Exception

        End Try
    End Sub


    Sub New()
        ' ID 6000 bis 9999 verfügbar
        For i As Integer = 6000 To 9999
            IDlist.Add(i)
        Next
    End Sub

    Sub Add(ByVal File As String, ByVal name As String, ByVal ID As Integer)
        ' IDlist is not touched here; reserving the ID is done separately through removeID.
        Dim pic As New ZSCImg(File, name, ID)
        pic.CalcUIDs(PicPath)
        Piclist.Add(pic)
    End Sub
   


    Private Function CopyPicToPicSpace(ByVal file As String) As String
        Try
            'kopieren der Bilddateie in den Zwischenspeicher
            Dim fn As String
            Dim answer As MsgBoxResult
            Do
                fn = Path.GetFileName(file)
                ' An existing file of the same name in PicPath is kept and not overwritten; the
                ' return value is only the file name, e.g. a source path ending in "a.png" gives
                ' "a.png".
                If IO.File.Exists(file) Then
                    If Not IO.File.Exists(PicPath & "\" & fn) Then
                        IO.File.Copy(file, PicPath & "\" & fn)
                    End If
                    Return Path.GetFileName(PicPath & "\" & fn)
                Else
                    ' Retry repeats the existence check, Abort returns "Abort", and Ignore leaves
                    ' the loop and returns "Ignore"; an exception shows its text and returns
                    ' Nothing.
                    answer = MsgBox("Datei nicht gefunden" & file, MsgBoxStyle.AbortRetryIgnore)
                    If answer = MsgBoxResult.Abort Then
                        Return "Abort"
                    End If
                End If
            Loop While answer = MsgBoxResult.Retry
            If answer = MsgBoxResult.Ignore Then
                Return "Ignore"
            End If
            Return "Ignore"
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sorting makes element 0 the smallest free ID, e.g. 6000 on a fresh database; with an empty
    ''' IDlist ElementAt throws.
    ''' </summary>
    Function getNextID()
        IDlist.Sort()
        Dim ID As Integer = IDlist.ElementAt(0)
        Return ID
    End Function

    Sub removeID(ByRef id As Integer)
        IDlist.Remove(id)
    End Sub

    Private Enum Tag
        non
        Fileinfo
        Image
    End Enum

    Sub newZSC(ByVal FolderPath As String)
        ' Pictures live in the same folder as the database; CreateDirectory leaves an existing
        ' folder as it is.
        _workPath = FolderPath
        _PicPath = WorkPath
        Directory.CreateDirectory(PicPath)

    End Sub

    Sub readZSC(ByVal path As String, Optional ByVal IgnoreExpectetContend As Boolean = False)
        ' The folder of the database file becomes both the working and the picture folder.
        _workPath = IO.Path.GetDirectoryName(path)
        _PicPath = WorkPath
        Directory.CreateDirectory(PicPath)

        Dim SR As TextReader = New StreamReader(path, System.Text.Encoding.Default)
        Dim zeile As String = ""
        Dim content As String = ""
        Dim aktuTag As Tag = Tag.non
        Do
            zeile = SR.ReadLine
            ' Comment lines are skipped, but the FileInfo check below still runs for them.
            If zeile Like "//*" Then
                'zeile is kommentar
            Else
                If zeile = TagSFileInfo Then aktuTag = Tag.Fileinfo
                If zeile = TagSImage Then
                    aktuTag = Tag.Image
                    ' The reader is handed to ZSCImg at its current position, so whatever lines
                    ' that constructor reads are never seen by this loop.
                    Dim pic As New ZSCImg(SR)
                    Piclist.Add(pic)
                    aktuTag = Tag.non
                End If
            End If
            If aktuTag = Tag.Fileinfo Then

                ' Only the text after "Content=" is compared: "Content=Image" and
                ' "Content=Image.Loco" are accepted silently, anything else asks whether to go on
                ' unless IgnoreExpectetContend is True.
                If zeile Like "Content=*" Then
                    content = zeile.Replace(TagContent, "")
                    If content = expectedContend Or content = expectedAlternativContend Then 'überprüfen ob Contend Content=Image.Loco entspricht
                    Else
                        If IgnoreExpectetContend = False Then
                            If MsgBox("Content entspricht nicht erwartungen, FileContend = " & content & " erwarted Image.Loco Weiterlesen???", MsgBoxStyle.YesNo) = MsgBoxResult.No Then  'soll des Programm hier beendet werden???
                                ' Answering No stops reading; pictures already added stay in
                                ' Piclist but get no type or UID calculation.
                                SR.Close()
                                Exit Sub
                            End If
                        End If
                    End If
                End If

                If zeile = TagEFileInfo Then            'fileinfo zu ende
                    aktuTag = Tag.non
                    ' A FileInfo block that closes without any Content= line asks before
                    ' continuing.
                    If content = "" Then
                        If MsgBox("No content!! Weiterlesen??", MsgBoxStyle.YesNo) = MsgBoxResult.No Then  'soll des Programm hier beendet werden???
                            SR.Close()
                            Exit Sub
                        End If

                    End If
                End If
            End If
        Loop Until zeile Is Nothing

        ' Types and UIDs are calculated only after the whole file is read and only when reading
        ' did not stop early.
        For Each pic As ZSCImg In Piclist
            pic.calcImgType(PicPath)
            pic.CalcUIDs(PicPath)
        Next

        SR.Close()
    End Sub


    Sub writeZSC(ByVal path As String)
        ' Saving first makes sure edits to the current picture are in Piclist before writing.
        saveCurrendPic()
        ' Opening with append False replaces any existing file.
        Dim SW As TextWriter = New StreamWriter(path, False, System.Text.Encoding.Default)
        With SW
            .WriteLine(TagKommentar)
            .WriteLine(TagKommentar & "             Image Datenbank")
            .WriteLine(TagKommentar)
            .WriteLine(TagSFileInfo)
            .WriteLine("Content=Image.Loco")
            .WriteLine(TagEFileInfo)
            For Each pic As ZSCImg In Piclist
                ' Pictures whose type is not Loco are left out of the file.
                If pic.ImgType = ZSCImg.eImgType.Loco Then
                    pic.writetoZSC(SW)
                End If
            Next
            .WriteLine()
            .Close()
        End With
    End Sub


    Private Sub cleanUpDB()
        Dim names As New List(Of String)

        For Each pic As ZSCImg In Piclist
            names.Add(pic.Name)
        Next
        names.Sort()
        For Each pic As ZSCImg In Piclist
            ' Abort stops the whole pass, so later pictures keep their old type and UIDs.
            If CopyPicToPicSpace(WorkPath & "\" & pic.File) = "Abort" Then Exit Sub
            pic.calcImgType(PicPath)
            pic.CalcUIDs(PicPath)
        Next

    End Sub


    ''' <summary>
    ''' Returns at the first Content= line inside a FileInfo block; if none is found, the loop ends
    ''' at end of file and the function returns False, the default for Boolean.
    ''' </summary>
    Shared Function IsImgLocoFile(ByRef path As String) As Boolean
        Using SR As TextReader = New StreamReader(path, System.Text.Encoding.Default)
            Dim zeile As String = ""
            Dim content As String = ""
            Dim aktuTag As Tag = Tag.non
            Do
                zeile = SR.ReadLine
                If zeile Like "//*" Then
                    'zeile is kommentar
                Else
                    If zeile = TagSFileInfo Then aktuTag = Tag.Fileinfo
                    If zeile = TagSImage Then
                        aktuTag = Tag.Image
                        aktuTag = Tag.non
                    End If
                End If
                If aktuTag = Tag.Fileinfo Then

                    If zeile Like "Content=*" Then
                        content = zeile.Replace(TagContent, "")
                        If content = expectedContend Or content = expectedAlternativContend Then 'überprüfen ob Contend Content=Image.Loco entspricht
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            Loop Until zeile Is Nothing
        End Using
    End Function

    Shared Function IsImgDesignFile(ByRef path As String) As Boolean
        Using SR As TextReader = New StreamReader(path, System.Text.Encoding.Default)
            Dim zeile As String = ""
            Dim content As String = ""
            Dim aktuTag As Tag = Tag.non
            Do
                zeile = SR.ReadLine
                If zeile Like "//*" Then
                    'zeile is kommentar
                Else
                    If zeile = TagSFileInfo Then aktuTag = Tag.Fileinfo
                    If zeile = TagSImage Then
                        aktuTag = Tag.Image
                        aktuTag = Tag.non
                    End If
                End If
                If aktuTag = Tag.Fileinfo Then

                    If zeile Like "Content=*" Then
                        content = zeile.Replace(TagContent, "")
                        ' Accepts plain "Image" or anything starting with "Image.Design", e.g.
                        ' "Image.Design2"; "Image.Loco" gives False.
                        If content = expectedAlternativContend Or content Like "Image.Design*" Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            Loop Until zeile Is Nothing
        End Using
    End Function

    Shared Function checkSmallPic(ByVal file As String) As Boolean
        Dim bm As Bitmap = Image.FromFile(file)

        ' Only exactly 150 wide by 50 high passes; on failure the real size is shown before
        ' returning False.
        If bm.Height = 50 And bm.Width = 150 Then
            bm.Dispose()
            Return True
        Else
            MsgBox("Das kleine Bild hat nicht das erforderliche Format 150x50 sondern " & bm.Width.ToString & "x" & bm.Height.ToString & "!", MsgBoxStyle.Critical)
            bm.Dispose()
            Return False
        End If
    End Function

    Shared Function checkLargePic(ByVal file As String) As Boolean
        Dim bm As Bitmap = Image.FromFile(file)

        ' Both sizes allow a range of six pixels: width 274 to 279 and height 88 to 93, so 276x90
        ' passes and 280x93 fails.
        If bm.Height <= 93 And bm.Height >= 88 And bm.Width <= 279 And bm.Width >= 274 Then
            bm.Dispose()
            Return True
        Else
            MsgBox("Das große Bild hat nicht das erforderliche Format 279x93 sondern " & bm.Width.ToString & "x" & bm.Height.ToString & "!", MsgBoxStyle.Critical)
            bm.Dispose()
            Return False
        End If
    End Function

    ''' <summary>
    ''' check if id is in use or not, return true if id in use
    ''' </summary>
    ''' <param name="id_Str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function checkID(ByVal id_Str As String) As Boolean
        Try
            ' A string that is not a number throws here and ends in the message box and False.
            Dim id As Integer = Convert.ToInt32(id_Str)
            For Each freeID In IDlist
                If freeID = id Then
                    'ID wird nicht verwendet
                    Return True
                End If
            Next


            ' An ID that is not free but used by a picture names that picture; an ID neither free
            ' nor used, e.g. 5000, is reported as not valid.
            For Each pic In Piclist
                If pic.Id = id Then
                    'marseage ID wird von .... verwendet
                    MsgBox("Diese ID wird von " & pic.Name & " belegt und kann somit nicht verwendet werden", MsgBoxStyle.Information)
                    Return False
                End If

            Next
            MsgBox("Id nicht gültig!")
            Return False
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try
    End Function


    Private Sub ZSCImgDB_currendPicChange() Handles Me.currendPicChange

    End Sub


End Class
