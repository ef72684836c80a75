Imports System.IO
Imports Xunit

Public Class CVSetTests

    ''' <summary>
    ''' A project holds its CVs from CV 1 upward, as a sound file holds them: 1-40, 256, 257, 513-524.
    ''' </summary>
    Private Shared Function Projekt() As DatenHandlingSound
        Dim zpp As New DatenHandlingSound
        For Each n As Integer In Enumerable.Range(1, 40).Concat({256, 257}).Concat(Enumerable.Range(513, 12))
            zpp(n) = 0
        Next
        Return zpp
    End Function

    <Fact>
    Public Sub WrittenSetReadsBackIntoAProject()
        Dim pfad As String = Path.GetTempFileName()
        Dim quelle As DatenHandlingSound = Projekt()
        quelle(3) = 30
        quelle(520) = 50
        quelle(7) = 70
        quelle.getCV(3).CvSet(0) = New CV_c.cv_s With {.cvset = CV_c.CVsets.Motor, .cvmask = 15, .erklaerungD = "Anfahrzeit", .erklaerungE = "Acceleration"}
        quelle.getCV(520).CvSet(2) = New CV_c.cv_s With {.cvset = CV_c.CVsets.Motor, .erklaerungD = "Vmax", .erklaerungE = "Top speed"}
        quelle.getCV(7).CvSet(0) = New CV_c.cv_s With {.cvset = CV_c.CVsets.Licht}
        ' A CV that the project to read into does not hold.
        quelle(600) = 60
        quelle.getCV(600).CvSet(0) = New CV_c.cv_s With {.cvset = CV_c.CVsets.Motor}
        quelle.WriteCVsetToFile(CV_c.CVsets.Motor, pfad)

        Dim ziel As DatenHandlingSound = Projekt()
        ziel.getCV(520).CvSet(0) = New CV_c.cv_s With {.cvset = CV_c.CVsets.Licht}
        ziel.ReadCVsetfromFile(pfad)
        Assert.Equal(30, ziel(3))
        Assert.Equal(50, ziel(520))
        Assert.Equal(0, ziel(7))
        Assert.Equal(60, ziel(600))
        Assert.Equal(quelle.Sound_array_E.Select(Function(cv) cv.Number), ziel.Sound_array_E.Select(Function(cv) cv.Number))
        Dim slot As CV_c.cv_s = ziel.getCV(3).CvSet(0)
        Assert.Equal(CV_c.CVsets.Motor, slot.cvset)
        Assert.Equal(15, slot.cvmask)
        Assert.Equal("Anfahrzeit", slot.erklaerungD)
        ' A slot the CV held before stays, and the set takes the next free one.
        Assert.Equal(CV_c.CVsets.Licht, ziel.getCV(520).CvSet(0).cvset)
        Assert.Equal("Top speed", ziel.getCV(520).CvSet(1).erklaerungE)
        File.Delete(pfad)
    End Sub

End Class
