' Finds, loads, saves and copies the two ZSC data files kept in one root folder: one holds image
' records and one holds loco records. checkZSCs scans the folder and hands each recognised file to
' the matching database object. It also remembers the image and loco file paths, which Save later
' writes both databases back to, so Save depends on an earlier checkZSCs. Picture changes raised
' by the image database are passed on to listeners as DBChange.
Imports System.IO
Public Class ZSCDB

    Private WithEvents ImgDB As New ZSCImgDB
    Private ImgZscFile As String
    Private WithEvents LocoDB As New ZSCLocoDB
    Private LocoZscFile As String

    Private _RootFolder As String


    Public ReadOnly Property getImgDB() As ZSCImgDB
        Get
            Return ImgDB
        End Get
    End Property
    Public ReadOnly Property getLocoDB() As ZSCLocoDB
        Get
            Return LocoDB
        End Get
    End Property

    ''' <summary>
    ''' The root folder changes only when the directory exists, so a bad path leaves the earlier
    ''' folder in place for CopyToUSB.
    ''' </summary>
    Public Function setRootFolder(ByRef rootFolder As String) As Boolean
        If Directory.Exists(rootFolder) Then
            _RootFolder = rootFolder
            Return True
        Else
            Return False
        End If

    End Function

    Public Function checkZSCs(ByRef rootFolder As String) As Boolean

        Dim ImgLocoFile As Boolean = False
        Dim LocoFile As Boolean = False
        Dim designimgloadedok As Boolean = False
        setRootFolder(rootFolder)
        ' Only top-level files are scanned, and one file may match more than one predicate. If
        ' several files match the same kind, the path from the last match is the one Save writes
        ' to.
        For Each filename In Directory.GetFiles(rootFolder)
            If ZSCImgDB.IsImgLocoFile(filename) Then
                ImgDB.readZSC(filename, False)
                ImgZscFile = filename
                ImgLocoFile = True
            End If
            If ZSCImgDB.IsImgDesignFile(filename) Then
                ImgDB.readZSC(filename, True)
                designimgloadedok = True
            End If
            If ZSCLocoDB.IsLocoFile(filename) Then
                LocoDB.readZSC(filename)
                LocoZscFile = filename
                LocoFile = True
            End If

        Next
        ' Success needs both the image-loco file and the loco file; the design image file is
        ' optional. A German message box is shown for each missing one.
        If ImgLocoFile And LocoFile Then
            Return True
        Else
            If Not ImgLocoFile Then
                MsgBox("Bild Datei nicht gefunden")
            End If
            If Not LocoFile Then
                MsgBox("Lok Datei nicht gefunden")
            End If

        End If
        Return False
    End Function
    Public Sub Save()
        ' Both writes share one Try, so if the image write throws, the loco file is not written.
        Try
            ImgDB.writeZSC(ImgZscFile)
            LocoDB.writetoZSC(LocoZscFile)
        Catch ex As Exception
            MsgBox(ex.ToString() & Environment.NewLine & ex.StackTrace())
        End Try
    End Sub

    Public Sub CopyToUSB(Path As String)
        Try
            Dim fileName As String
            ' CopyFile is called without overwrite, so an existing target file throws and the
            ' files after it are not copied.
            For Each fileName In Directory.GetFiles(_RootFolder)
                My.Computer.FileSystem.CopyFile(fileName, Path & "\" & System.IO.Path.GetFileName(fileName))
            Next
        Catch ex As Exception
            MsgBox(ex.ToString() & Environment.NewLine & ex.StackTrace())
        End Try

    End Sub
    Public Event DBChange()
    Public Sub PicDBEvent() Handles ImgDB.currendPicChange
        RaiseEvent DBChange()
    End Sub
    Private ReadFileCnt_ As Integer = 0
    Public ReadOnly Property ReadFileCnt() As Integer
        Get
            Return ReadFileCnt_
        End Get
    End Property
End Class
