Imports System.IO
Imports Xunit

Public Class SoundFileTests

    ''' <summary>
    ''' The smallest FunctionSoundInterface that storeInArray takes; only FunctionNum and the three
    ''' sound CVs are set.
    ''' </summary>
    Private Class FunctionSound
        Implements FunctionSoundInterface
        Public Property isEmpty As Boolean Implements FunctionSoundInterface.isEmpty
        Public Property FunctionNum As Integer Implements FunctionSoundInterface.FunctionNum
        Public Property soundCV1 As Byte Implements FunctionSoundInterface.soundCV1
        Public Property soundCV2 As Byte Implements FunctionSoundInterface.soundCV2
        Public Property soundCV3 As Byte Implements FunctionSoundInterface.soundCV3
    End Class

    <Fact>
    Public Sub WrittenSoundFileReadsBack()
        Dim pfad As String = Path.GetTempFileName()
        Dim zpp As New DatenHandlingSound
        ' The 512 flash bytes follow i Mod 251, so the bytes vary and any byte out of place shows
        ' in the comparison.
        zpp.Sound_array_Flash = New Byte(511) {}
        For i As Integer = 0 To 511
            zpp.Sound_array_Flash(i) = CByte(i Mod 251)
        Next
        ' Byte 4 * 2 = 8 goes with sound index 2, which is why the name with index 2 reads back
        ' with class Glocke.
        zpp.Sound_array_Flash(4 * 2) = DatenHandlingSound.SoundKlasssen.Glocke
        zpp.zeigerF = 64
        zpp.lenghtF = 512
        zpp.zeigerE = 600
        zpp.zeigerSoundNamen = 700
        ' CVs 1, 256 and 516 to 518 make five, the AnzahlE expected after reading.
        zpp(1) = 3
        zpp(256) = 77
        For cv As Integer = 516 To 518
            zpp(cv) = 0
        Next
        zpp.AnzahlSoundNamen = 1
        zpp.SoundNamen = {New DatenHandlingSound.SoundNamen_s With {.index = 2, .name = "Glöckchen" & Chr(0)}}
        ' storeInArray puts function 2's sound CVs 11, 12 and 13 into CVs 516 to 518.
        zpp.storeInArray({New FunctionSound With {.FunctionNum = 2, .soundCV1 = 11, .soundCV2 = 12, .soundCV3 = 13}})
        zpp.writeSoundFile(pfad)

        Dim gelesen As New DatenHandlingSound
        Assert.True(gelesen.readSoundFile(pfad))
        Assert.Equal(zpp.Sound_array_Flash, gelesen.Sound_array_Flash)
        Assert.Equal(5, gelesen.AnzahlE)
        Assert.Equal(3, gelesen(1))
        Assert.Equal(77, gelesen(256))
        Assert.Equal({11, 12, 13}, {gelesen(516), gelesen(517), gelesen(518)})
        Dim leer As Boolean
        ' The trailing Chr(0) is part of the stored name and comes back with it.
        Assert.Equal("Glöckchen" & Chr(0), gelesen.getname(2, leer))
        Assert.False(leer)
        Assert.Equal(DatenHandlingSound.SoundKlasssen.Glocke, gelesen.SoundNamen(0).soundklasse)

        ' A CV set that the file did not hold is written and counted.
        gelesen(600) = 5
        gelesen.writeSoundFile(pfad)
        Dim erneut As New DatenHandlingSound
        Assert.True(erneut.readSoundFile(pfad))
        Assert.Equal(6, erneut.AnzahlE)
        Assert.Equal(5, erneut(600))
        File.Delete(pfad)
    End Sub

    <Fact>
    Public Sub FileWithoutSPIsRefused()
        Dim pfad As String = Path.GetTempFileName()
        ' A file of 64 zero bytes lacks what readSoundFile looks for, so it returns False instead
        ' of reading.
        File.WriteAllBytes(pfad, New Byte(63) {})
        Assert.False(New DatenHandlingSound().readSoundFile(pfad))
        File.Delete(pfad)
    End Sub

End Class
