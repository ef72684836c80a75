Imports System.IO
Imports System.Drawing
Imports Xunit

Public Class ProjectFolderTests

    ''' <summary>
    ''' Draws an empty bitmap of the given size and saves it as PNG; the tests use only its width
    ''' and height.
    ''' </summary>
    Friend Shared Sub Bild(ByVal pfad As String, ByVal breite As Integer, ByVal hoehe As Integer)
        Using bm As New Bitmap(breite, hoehe)
            bm.Save(pfad, Imaging.ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>
    ''' Builds a project folder: loco.zsc with Taurus (two function blocks, a tacho and a decoder)
    ''' and Krokodil, and, unless mitBildDB is False, an image.zsc listing three pictures.
    ''' </summary>
    Friend Shared Function Ordner(Optional ByVal mitBildDB As Boolean = True) As String
        Dim pfad As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(pfad)
        File.WriteAllLines(Path.Combine(pfad, "loco.zsc"), {
            "//", "[FileInfo]", "Content=ZsDb.Loco", "[/FileInfo]",
            "[Loco]", "TSE=DCC.28", "Addr=3", "Name=Taurus", "Image=6001",
            "[Fx]", "Num=1", "Mode=Switch", "Image=6003", "[/Fx]",
            "[Fx]", "Num=15", "Mode=Pulse", "Image=6003", "[/Fx]",
            "[Tacho]", "Design=6002", "[/Tacho]",
            "[Decoder]", "Name=MX645", "[/Decoder]", "[/Loco]",
            "[Loco]", "TSE=MM2.14", "Addr=78", "Name=Krokodil", "Image=6004", "[/Loco]"})
        ' The Ids "6001.5" and "6004.1" carry a suffix after the dot; "6002" has none.
        If mitBildDB Then
            File.WriteAllLines(Path.Combine(pfad, "image.zsc"), {
                "//", "[FileInfo]", "Content=Image.Loco", "[/FileInfo]",
                "[Image]", "Type=Loco", "Id=6001.5", "Name=Taurus", "Autor=A", "File=6001.02.png", "[/Image]",
                "[Image]", "Type=Loco", "Id=6004.1", "Name=Krokodil", "Autor=B", "Value1=120", "File=6004.02.png", "[/Image]",
                "[Image]", "Type=Loco", "Id=6002", "Name=Tacho", "File=6002.png", "[/Image]"})
        End If
        ' 6001 and 6004 are 279 x 93, 6002 is 128 x 128 (it is read as a tacho), and 6003 is 50 x
        ' 30.
        Bild(Path.Combine(pfad, "6001.02.png"), 279, 93)
        Bild(Path.Combine(pfad, "6002.png"), 128, 128)
        Bild(Path.Combine(pfad, "6003.png"), 50, 30)
        Bild(Path.Combine(pfad, "6004.02.png"), 279, 93)
        Return pfad
    End Function

    <Fact>
    Public Sub FolderIsEditedSavedReadAgainAndCopied()
        Dim pfad As String = Ordner()
        ' Without FxMax, the highest function number and not the block count sets it, 28 at most.
        File.AppendAllLines(Path.Combine(pfad, "loco.zsc"), {"[Loco]", "TSE=DCC.128", "Addr=5", "Name=Vectron"}.Concat(
            Enumerable.Range(0, 29).SelectMany(Function(n) {"[Fx]", "Num=" & n, "Mode=Switch", "Image=" & (6100 + n), "[/Fx]"})).Concat({"[/Loco]"}))
        ' Vectron brings 29 blocks, numbered 0 to 28.
        Dim db As New ZSCDB
        Assert.True(db.checkZSCs(pfad))
        ' The picture's own size gives its type, and an Id without suffix is read whole.
        Dim tacho As ZSCImg = db.getImgDB.getImgList.Single(Function(p) p.Name = "Tacho")
        Assert.Equal({"6002", "Tacho"}, {tacho.Id, tacho.ImgType.ToString})
        Dim taurus As ZSCLoco = db.getLocoDB.getLocoToName("Taurus")
        ' "DCC.28" in the file becomes DCC_28.
        Assert.Equal(ZSCLoco.TSE_e.DCC_28, taurus.TSE)
        Assert.Equal(6002, taurus.TachoDesign)
        Assert.Equal(6003, taurus.FX_Image(1))
        Assert.Equal("MX645", taurus.DecoderName)

        ' A new loco with address 11 and a changed forward speed on Taurus are saved below and
        ' must be read back.
        db.getLocoDB.addNewLoco("Ae 6/6", 11)
        taurus.SpeedFwd = 120
        ' An assigned picture takes the place of the one of its name, with or without a current one.
        Dim ohneAktuelles As New ZSCImgDB
        ohneAktuelles.currendPic = New ZSCImg("6005.png", "Neu", 6005)
        db.getImgDB.setPicActiv("Taurus")
        db.getImgDB.currendPic = New ZSCImg("6001.02.png", "Taurus", 6001) With {.Autor = "D"}
        db.getImgDB.setPicActiv("Krokodil")
        db.getImgDB.currendPic.Autor = "C"
        ' Save writes loco.zsc and image.zsc back into the same folder, which the next ZSCDB
        ' reads.
        db.Save()

        Dim neu As New ZSCDB
        Assert.True(neu.checkZSCs(pfad))
        ' The names come back sorted, with the new loco among them.
        Assert.Equal({"Ae 6/6", "Krokodil", "Taurus", "Vectron"}, neu.getLocoDB.getAllLocoNames())
        Assert.Equal(11, neu.getLocoDB.getLocoToName("Ae 6/6").Adresse)
        Assert.Equal(120, neu.getLocoDB.getLocoToName("Taurus").SpeedFwd)
        Assert.Equal(ZSCLoco.Mode_e.Pulse, neu.getLocoDB.getLocoToName("Taurus")(15))
        ' Function 27 of Vectron kept 6100 + 27 = 6127.
        Assert.Equal(6127, neu.getLocoDB.getLocoToName("Vectron").FX_Image(27))
        Assert.Equal("D", neu.getImgDB.getImgList.Single(Function(p) p.Name = "Taurus").Autor)
        Dim kroko As ZSCImg = neu.getImgDB.getImgList.Single(Function(p) p.Name = "Krokodil")
        Assert.Equal("C", kroko.Autor)
        ' Value1=120 reads back as "=120".
        Assert.Equal("=120", kroko.VMAX)
        ' "6004.1" splits into Id 6004 and SubID 1.
        Assert.Equal("6004", kroko.Id)
        Assert.Equal(1, kroko.SubID)
        neu.Save()
        ' After a second save, two of the three image entries have an ImageCRC line.
        Assert.Equal(2, File.ReadAllLines(Path.Combine(pfad, "image.zsc")).Count(Function(z) z.StartsWith("ImageCRC=")))

        Dim stick As String = pfad & "_stick"
        Directory.CreateDirectory(stick)
        ' After CopyToUSB, the stick folder holds the same file names as the project folder.
        neu.CopyToUSB(stick)
        Assert.Equal(Directory.GetFiles(pfad).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f),
                     Directory.GetFiles(stick).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
    End Sub

    <Fact>
    Public Sub FolderWithoutImageDatabaseIsRefused()
        ' Without image.zsc, checkZSCs refuses the folder even though loco.zsc and the pictures
        ' are there.
        Assert.False(New ZSCDB().checkZSCs(Ordner(False)))
    End Sub

End Class
