Imports System.IO
Imports Xunit

''' <summary>
''' Pictures are taken or refused by their pixel size; the files are blank PNGs made by
''' ProjectFolderTests.Bild.
''' </summary>
Public Class PictureTests

    Private Shared Function Neu(ByVal ordner As String, ByVal name As String, ByVal breite As Integer, ByVal hoehe As Integer) As String
        Dim pfad As String = Path.Combine(ordner, name)
        ProjectFolderTests.Bild(pfad, breite, hoehe)
        Return pfad
    End Function

    <Fact>
    Public Sub PicturesAreAssignedOnlyInTheirSize()
        Dim pfad As String = ProjectFolderTests.Ordner()
        Dim db As New ZSCDB
        db.checkZSCs(pfad)
        Dim loks As ZSCLocoDB = db.getLocoDB
        Dim quelle As String = pfad & "_neu"
        Directory.CreateDirectory(quelle)

        ' A 276 x 90 picture is taken as the loco picture, and its number 7001 comes from the file
        ' name 7001.02.png.
        loks.setLocoImagePathToName("Krokodil", Neu(quelle, "7001.02.png", 276, 90))
        Assert.Equal(7001, loks.getLocoToName("Krokodil").FahrzeugImagnum)
        Assert.True(File.Exists(loks.getLocoImagePathToName("Krokodil")))
        Assert.Equal("7001.02.png", Path.GetFileName(loks.getLocoImagePathToName("Krokodil").Replace("\", "/")))
        ' A 150 x 50 picture is refused, so the loco keeps 7001.
        loks.setLocoImagePathToName("Krokodil", Neu(quelle, "7002.02.png", 150, 50))
        Assert.Equal(7001, loks.getLocoToName("Krokodil").FahrzeugImagnum)

        ' setTachoImagePathToName returns the new number when the size fits and 0 when it does
        ' not, and in that case the earlier tacho design stays.
        Assert.Equal(7003, loks.setTachoImagePathToName("Krokodil", Neu(quelle, "7003.png", 128, 18)))
        Assert.EndsWith("7003.png", loks.getTachoImagePathToName("Krokodil"))
        Assert.Equal(0, loks.setTachoImagePathToName("Krokodil", Neu(quelle, "7004.png", 200, 18)))
        Assert.Equal(7003, loks.getLocoToName("Krokodil").TachoDesign)

        ' For function 4, a 30 x 18 picture is taken and a 60 x 18 picture is refused.
        loks.setFXImagePathAndNumToName("Krokodil", Neu(quelle, "7005.png", 30, 18), 4)
        Assert.EndsWith("7005.png", loks.getFxImagePathToName("Krokodil", 4))
        loks.setFXImagePathAndNumToName("Krokodil", Neu(quelle, "7006.png", 60, 18), 4)
        Assert.Equal(7005, loks.getLocoToName("Krokodil").FX_Image(4))

        ' The tested bounds: 150 x 50 counts as small but 151 x 50 does not; 274 x 88 counts as
        ' large but 273 x 93 does not.
        Assert.True(ZSCImgDB.checkSmallPic(Neu(quelle, "klein.png", 150, 50)))
        Assert.False(ZSCImgDB.checkSmallPic(Neu(quelle, "klein2.png", 151, 50)))
        Assert.True(ZSCImgDB.checkLargePic(Neu(quelle, "gross.png", 274, 88)))
        Assert.False(ZSCImgDB.checkLargePic(Neu(quelle, "gross2.png", 273, 93)))
    End Sub

    <Fact>
    Public Sub ImageIdsAndCrc()
        Dim pfad As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim bilder As New ZSCImgDB
        ' newZSC must create the folder, since the next line writes into it.
        bilder.newZSC(pfad)
        ' These nine bytes give CRC-32 CBF43926, which Add stores for the picture.
        File.WriteAllText(Path.Combine(pfad, "6000.png"), "123456789")
        Assert.Equal(6000, bilder.getNextID())
        bilder.Add("6000.png", "Test", bilder.getNextID())
        Assert.Equal("CBF43926", bilder.getImgList(0).CRC)
        ' A removed ID is not handed out again: the next one is 6001, and checkID accepts 6001 but
        ' not 6000 or 5000.
        bilder.removeID(6000)
        Assert.Equal(6001, bilder.getNextID())
        Assert.True(bilder.checkID("6001"))
        Assert.False(bilder.checkID("6000"))
        Assert.False(bilder.checkID("5000"))
    End Sub

End Class
