Imports Xunit
Imports MeltaLia

''' <summary>
''' Checks that preparing a revive takes only a firmware zip that matches the device model.
''' </summary>
Public Class ReviveTests

    <Fact>
    Public Sub ReviveAcceptsOnlyTheModelsFile()
        ZipInFWDir("MX1FW_2K0407.zip", "mx1_2k.hex", HexText(4))
        ZipInFWDir("MX1FW_EC0407.zip", "mx1_ec.hex", HexText(4))
        Dim c As New Controller
        ' Both zips hold the same four-row hex text, so only the file name tells them apart:
        ' MX1_2000 takes the 2K zip and refuses the EC one.
        Assert.True(c.reanimierenMX1Vorbereiten("MX1FW_2K0407.zip", Device_c.DeviceType.MX1_2000, "/dev/null"))
        Assert.False(c.reanimierenMX1Vorbereiten("MX1FW_EC0407.zip", Device_c.DeviceType.MX1_2000, "/dev/null"))
    End Sub

End Class
