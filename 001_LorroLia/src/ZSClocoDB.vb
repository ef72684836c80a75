' Loads a line-based locomotive database into a list of ZSCLoco objects, writes it back, and
' manages images whose file names begin with a four-digit number. readZSC must run first: it sets
' the working and temp directory to the file's own directory, hands each [Loco] block to the
' ZSCLoco constructor on the same reader, and then indexes and copies pictures. The getters turn a
' loco's stored image number into a path under temppath. The setters check the pixel size of a
' chosen image, copy every file sharing its number into temppath, and store that number on the
' loco.
Imports System.IO
Imports System.Text
Imports System.Drawing
Imports System.Drawing.Imaging

Public Class ZSCLocoDB

    ''' <summary>
    ''' Locos in file order, then in the order addNewLoco appended them; writetoZSC writes them in
    ''' this order.
    ''' </summary>
    Private Locolist As New List(Of ZSCLoco)

    Private ZSCpath, workpath As String
    ''' <summary>
    ''' readZSC sets this to the same directory as workpath; every returned image path is temppath
    ''' plus the bare file name.
    ''' </summary>
    Private temppath As String
    ''' <summary>
    ''' Index of numbered picture files, each pairing a four-digit number with a full path; several
    ''' entries can share a number, and entries are appended without a duplicate check.
    ''' </summary>
    Private gloabalworkPiclist As New List(Of workPic)

    ''' <summary>
    ''' Value written after Content= by writetoZSC and required by IsLocoFile for a True result.
    ''' </summary>
    Const expectedContend = "ZsDb.Loco"

    ''' <summary>
    ''' Section markers are compared against whole lines with plain equality, so surrounding spaces
    ''' stop a match.
    ''' </summary>
    Public Const TagSFileInfo As String = "[FileInfo]"
    Public Const TagEFileInfo As String = "[/FileInfo]"
    Public Const TagSLoco As String = "[Loco]"
    Public Const TagELoco As String = "[/Loco]"
    Public Const TagSFx As String = "[Fx]"
    Public Const TagEFx As String = "[/Fx]"
    Public Const TagSTacho As String = "[Tacho]"
    Public Const TagETacho As String = "[/Tacho]"
    Public Const TagSDecoder As String = "[Decoder]"
    Public Const TagEDecoder As String = "[/Decoder]"

    Public Const TagContent As String = "Content="
    Public Const TagTSE As String = "TSE="
    Public Const TagFxMax As String = "FxMax="
    Public Const TagAddr As String = "Addr="
    Public Const TagName As String = "Name="
    Public Const TagImage As String = "Image="
    Public Const TagArtNr As String = "ArtNr="
    Public Const TagSpeedFwd As String = "SpeedFwd="
    Public Const TagSpeedRev As String = "SpeedRev="
    Public Const TagSpeedRng As String = "SpeedRng="
    Public Const TagSystemAZ As String = "System-AZ="
    Public Const TagSystemBZ As String = "System-BZ="
    Public Const TagDecoderAZ As String = "Decoder-AZ="
    Public Const TagDecoderBZ As String = "Decoder-BZ="
    Public Const TagAZ As String = "AZ="
    Public Const TagBZ As String = "BZ="
    Public Const TagNum As String = "Num="
    Public Const TagMode As String = "Mode="
    Public Const TagDesign As String = "Design="

    ''' <summary>
    ''' Readers skip any line starting with this; writetoZSC uses it for the header lines.
    ''' </summary>
    Public Const TagKommentar As String = "//"


    ''' <summary>
    ''' Reader state. Loco is set and cleared at once, because the ZSCLoco constructor consumes that
    ''' block itself.
    ''' </summary>
    Private Enum Tag
        non
        Fileinfo
        Loco
    End Enum

    Private Structure workPic
        Dim num As Integer
        Dim path As String
    End Structure

    Public Sub readZSC(ByVal path As String)
        Dim textline As String
        Dim myTag As Tag
        Dim filecontend As String

        ZSCpath = path
        workpath = IO.Path.GetDirectoryName(path)

        temppath = workpath
        ' Creating a directory that already exists does nothing, so this is harmless when temppath
        ' equals workpath.
        Directory.CreateDirectory(temppath)

        ' writetoZSC uses the same default encoding, so special characters round-trip between the
        ' two.
        Dim reade As TextReader = New StreamReader(path, Encoding.Default)
        textline = ""
        myTag = Tag.non
        filecontend = ""
        Do
            ' ReadLine returns Nothing at the end of the file; Like and = treat it as an empty
            ' string, so the last pass matches nothing and the loop then ends.
            textline = reade.ReadLine
            If textline Like "//*" Then
                'nurKommentar
            ElseIf textline = TagSFileInfo Then
                myTag = Tag.Fileinfo
            ElseIf textline = TagSLoco Then
                myTag = Tag.Loco
                ' The constructor reads further lines from this same reader, and this loop never
                ' sees the lines it consumed.
                Locolist.Add(New ZSCLoco(reade))
                myTag = Tag.non
            End If

            ' Once [FileInfo] is seen, every line is checked for Content= until [/FileInfo] resets
            ' the state.
            If myTag = Tag.Fileinfo Then
                If textline Like TagContent & "*" Then
                    filecontend = textline.Replace(TagContent, "")

                    If filecontend = expectedContend Then
                        'ok
                    Else
                        ' Answering No closes the reader and returns before pictures are indexed,
                        ' so the image getters will find nothing.
                        If MsgBox("Content entspricht nicht erwartungen, FileContend = " & filecontend & " erwarted " & expectedContend & " Weiterlesen???", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                            reade.Close()
                            Exit Sub
                        End If
                    End If
                End If

                If textline = TagEFileInfo Then
                    myTag = Tag.non
                    If filecontend = "" Then
                        If MsgBox("No content!! Weiterlesen??", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                            reade.Close()
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Loop Until textline Is Nothing

        reade.Close()

        ' Pictures are indexed only after all locos are read, because copyUsedPicturesToTemp needs
        ' each loco's picture numbers.
        findAllPictures(workpath)
        copyUsedPicturesToTemp()
    End Sub

    ''' <summary>
    ''' Decides on the first Content= line found after [FileInfo] and closes the reader on every
    ''' path. It returns False when the file has no such line.
    ''' </summary>
    Public Shared Function IsLocoFile(ByRef Path As String) As Boolean
        Dim textline As String
        Dim myTag As Tag
        Dim filecontend As String

        Dim reade As TextReader = New StreamReader(Path, Encoding.Default)
        textline = ""
        myTag = Tag.non
        filecontend = ""
        Do
            textline = reade.ReadLine
            If textline Like "//*" Then
                'nurKommentar
            ElseIf textline = TagSFileInfo Then
                myTag = Tag.Fileinfo
            ElseIf textline = TagSLoco Then
                myTag = Tag.Loco
                myTag = Tag.non
            End If

            If myTag = Tag.Fileinfo Then
                If textline Like TagContent & "*" Then
                    filecontend = textline.Replace(TagContent, "")

                    If filecontend = expectedContend Then
                        'ok
                        reade.Close()
                        Return True
                    Else
                        reade.Close()
                        Return False
                    End If
                End If
            End If
        Loop Until textline Is Nothing

        reade.Close()
        Return False
    End Function

    ''' <summary>
    ''' Overwrites the file: a comment header, FileInfo with the expected content, then each loco
    ''' writes its own block through the shared writer.
    ''' </summary>
    Public Sub writetoZSC(ByVal path As String)
        Dim writer As TextWriter = New StreamWriter(path, False, System.Text.Encoding.Default)

        With writer
            .WriteLine(TagKommentar)
            .WriteLine(TagKommentar & "             Lok Datenbank")
            .WriteLine(TagKommentar)

            .WriteLine(TagSFileInfo)
            .WriteLine(TagContent & expectedContend)

            .WriteLine(TagEFileInfo)

            For Each lok As ZSCLoco In Locolist
                lok.writetoZSC(writer)
            Next

            .WriteLine()

            .Close()
        End With
    End Sub

    ''' <summary>
    ''' Returns a sorted copy of the names, keeping any duplicates.
    ''' </summary>
    Public Function getAllLocoNames() As List(Of String)
        Dim names As New List(Of String)
        For Each loco As ZSCLoco In Locolist
            names.Add(loco.Name)
        Next
        names.Sort()
        Return names
    End Function

    ''' <summary>
    ''' Returns the first loco with exactly this name, or Nothing.
    ''' </summary>
    Public Function getLocoToName(ByVal name As String) As ZSCLoco
        For Each loco As ZSCLoco In Locolist
            If loco.Name = name Then
                Return loco
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Needs a picture with the loco's image number whose file name contains ".02". For example,
    ''' with number 12 and files 0012.01.png and 0012.02.png, the result is temppath\0012.02.png.
    ''' Returns Nothing if no file matches.
    ''' </summary>
    Public Function getLocoImagePathToName(ByVal name As String) As String
        For Each loco As ZSCLoco In Locolist
            If loco.Name = name Then
                For Each pic As workPic In gloabalworkPiclist
                    If pic.num = loco.FahrzeugImagnum Then

                        If Path.GetFileName(pic.path) Like "*.02*" Then
                            Return (temppath & "\" & Path.GetFileName(pic.path))

                        End If

                    End If
                Next
            End If
        Next
        Return Nothing
    End Function

    Public Sub setLocoImagePathToName(ByVal name As String, ByVal imagepath As String)
        Dim newnum As Integer
        Dim loco As ZSCLoco
        Dim img As System.Drawing.Bitmap

        ' Every loco with this name gets the new number, and the image file is opened again for
        ' each one.
        For Each loco In Me.Locolist
            If loco.Name = name Then
                img = Image.FromFile(imagepath)
                ' Accepts 274–279 px wide by 88–93 px high, for example 276x90. Any other size
                ' shows a message and returns before any loco changes.
                If img.Height <= 93 And img.Height >= 88 And img.Width <= 279 And img.Width >= 274 Then
                    img.Dispose()

                Else
                    img.Dispose()
                    MsgBox("Dieses Bild hat nicht die empfohlene Größe (88-93/274-279)!")
                    Return
                End If
                ' The file name must start with four digits, or the conversion inside this call
                ' throws.
                newnum = copyAllPicWithSameNumToTemp(imagepath)

                loco.FahrzeugImagnum = newnum
            End If
        Next
    End Sub

    ''' <summary>
    ''' Updates only the first loco with this name and returns the new number. It returns 0 when the
    ''' name is unknown or the size check fails.
    ''' </summary>
    Public Function setTachoImagePathToName(ByVal name As String, ByVal imagepath As String) As Integer
        For Each loco As ZSCLoco In Locolist
            If loco.Name = name Then
                Dim img As System.Drawing.Bitmap

                img = Image.FromFile(imagepath)
                ' Accepts widths of 115–135 px and heights of 15–135 px.
                If img.Height <= 135 And img.Height >= 15 And img.Width <= 135 And img.Width >= 115 Then
                    img.Dispose()

                Else
                    img.Dispose()
                    MsgBox("Dieses Bild hat nicht die empfohlene Größe (128x128 oder 128x18)!")
                    Exit For
                End If
                Dim newnum As Integer
                newnum = copyAllPicWithSameNumToTemp(imagepath)
                loco.TachoDesign = newnum
                Return newnum
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Same flow as setLocoImagePathToName, but the number goes into slot Fxnum of FX_Image.
    ''' </summary>
    Public Sub setFXImagePathAndNumToName(ByVal name As String, ByVal imagepath As String, ByVal Fxnum As Integer)
        Dim newnum As Integer
        Dim loco As ZSCLoco
        Dim img As System.Drawing.Bitmap

        For Each loco In Me.Locolist
            If loco.Name = name Then

                img = Image.FromFile(imagepath)
                ' Accepts widths of 25–55 px and heights of 13–35 px.
                If img.Height <= 35 And img.Height >= 13 And img.Width <= 55 And img.Width >= 25 Then
                    img.Dispose()

                Else
                    img.Dispose()
                    MsgBox("Dieses Bild hat nicht die empfohlene Größe (50x30 oder 30x18)!")
                    Return
                End If
                newnum = copyAllPicWithSameNumToTemp(imagepath)

                loco.FX_Image(Fxnum) = newnum
            End If
        Next
    End Sub

    ''' <summary>
    ''' Takes the first indexed file with the loco's tacho number, without any file-name filter. The
    ''' result therefore depends on the order of gloabalworkPiclist.
    ''' </summary>
    Public Function getTachoImagePathToName(ByVal name As String) As String
        For Each loco As ZSCLoco In Locolist
            If loco.Name = name Then
                For Each pic As workPic In gloabalworkPiclist
                    If pic.num = loco.TachoDesign Then
                        Return (temppath & "\" & Path.GetFileName(pic.path))

                    End If
                Next
            End If
        Next
        Return Nothing
    End Function
    Public Function getFxImagePathToName(ByVal name As String, ByVal Fxnum As Integer) As String
        For Each loco As ZSCLoco In Locolist
            If loco.Name = name Then
                For Each pic As workPic In gloabalworkPiclist
                    If pic.num = loco.FX_Image(Fxnum) Then
                        Return (temppath & "\" & Path.GetFileName(pic.path))

                    End If
                Next
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Recursive: subdirectories are indexed before the files of this directory. A missing
    ''' directory adds nothing.
    ''' </summary>
    Private Sub findAllPictures(ByVal dirpath As String)
        Dim workpic As workPic

        If IO.Directory.Exists(dirpath) Then
            For Each subdir As String In IO.Directory.GetDirectories(dirpath)
                findAllPictures(subdir)
            Next
            For Each filepath As String In IO.Directory.GetFiles(dirpath)
                ' Each # in the pattern matches one digit. For example, 0042_front.png is indexed
                ' as number 42; a conversion error skips the file silently.
                If Path.GetFileName(filepath) Like "####*" Then
                    Try
                        workpic.num = Convert.ToInt32(Path.GetFileName(filepath).Substring(0, 4))
                        workpic.path = filepath
                        gloabalworkPiclist.Add(workpic)
                    Catch ex As Exception

                    End Try
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies by bare file name, never overwriting. If two subdirectories hold the same name, the
    ''' first file copied stays.
    ''' </summary>
    Private Sub copyUsedPicturesToTemp()
        For Each loco As ZSCLoco In Locolist
            For Each num As Integer In loco.getPiclist
                For Each workpic As workPic In gloabalworkPiclist
                    If workpic.num = num Then
                        If Not System.IO.File.Exists(temppath & "\" & Path.GetFileName(workpic.path)) Then
                            System.IO.File.Copy(workpic.path, (temppath & "\" & Path.GetFileName(workpic.path)))
                        End If
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Takes the number from the chosen file's name, for example 0007b.png gives 7. Every file in
    ''' the same directory, but not its subdirectories, that starts with 0007 is copied into
    ''' temppath with overwrite and added to the index. Copy errors are ignored, and the number is
    ''' returned regardless.
    ''' </summary>
    Private Function copyAllPicWithSameNumToTemp(ByVal filepath As String) As Integer
        Dim num As Integer
        Dim workpic As workPic

        Dim picpath As String
        picpath = Path.GetDirectoryName(filepath)
        num = Convert.ToInt32(Path.GetFileName(filepath).Substring(0, 4))
        For Each altPath As String In IO.Directory.GetFiles(picpath)
            If Path.GetFileName(altPath) Like num.ToString("0000") & "*" Then
                Try
                    System.IO.File.Copy(altPath, (temppath & "\" & Path.GetFileName(altPath)), True)
                Catch ex As Exception
                End Try
                workpic = Nothing
                workpic.num = num
                workpic.path = altPath
                gloabalworkPiclist.Add(workpic)
            End If
        Next
        Return num
    End Function

    ''' <summary>
    ''' Appends without checking names, so duplicates are allowed; the name lookups then act on the
    ''' first match or on all matches.
    ''' </summary>
    Public Sub addNewLoco(ByVal name As String, ByVal addr As Integer)
        Dim loco As New ZSCLoco(name, addr)
        Locolist.Add(loco)
    End Sub

End Class
