Imports System.IO
Imports Xunit

Public Class CVSetTests

    ''' <summary>
    ''' ReadCVsetfromFile indexes Sound_array_E by CV number, so the project holds CV n at index n.
    ''' </summary>
    Private Shared Function Projekt() As DatenHandlingSound
        Dim zpp As New DatenHandlingSound
        For n As Integer = 0 To 10
            zpp(n) = 0
        Next
        Return zpp
    End Function

    <Fact>
    Public Sub WrittenSetReadsBackIntoAProject()
        Dim pfad As String = Path.GetTempFileName()
        Dim quelle As DatenHandlingSound = Projekt()
        quelle(3) = 30
        quelle(5) = 50
        quelle(7) = 70
        quelle.getCV(3).CvSet(0) = New CV_c.cv_s With {.cvset = CV_c.CVsets.Motor, .cvmask = 15, .erklaerungD = "Anfahrzeit", .erklaerungE = "Acceleration"}
        quelle.getCV(5).CvSet(2) = New CV_c.cv_s With {.cvset = CV_c.CVsets.Motor, .erklaerungD = "Vmax", .erklaerungE = "Top speed"}
        quelle.getCV(7).CvSet(0) = New CV_c.cv_s With {.cvset = CV_c.CVsets.Licht}
        quelle.WriteCVsetToFile(CV_c.CVsets.Motor, pfad)

        Dim ziel As DatenHandlingSound = Projekt()
        ziel.ReadCVsetfromFile(pfad)
        Assert.Equal(30, ziel(3))
        Assert.Equal(50, ziel(5))
        Assert.Equal(0, ziel(7))
        Dim slot As CV_c.cv_s = ziel.getCV(3).CvSet(0)
        Assert.Equal(CV_c.CVsets.Motor, slot.cvset)
        Assert.Equal(15, slot.cvmask)
        Assert.Equal("Anfahrzeit", slot.erklaerungD)
        Assert.Equal("Top speed", ziel.getCV(5).CvSet(0).erklaerungE)
        File.Delete(pfad)
    End Sub

End Class
