''' <summary>
''' The chart jobs through Form1's buttons. Expected longitudes were taken once from python3-ephem
''' (geocentric, ecliptic of date).
''' </summary>
Public Class ChartTests

    Private ReadOnly J2000 As New Date(2000, 1, 1, 12, 0, 0)

    <Fact>
    Sub MakeDrawsTheChosenLayout()
        Using form = Start()
            Make(form, J2000, 0, J2000.AddDays(182), 0)
            Assert.Equal(New Size(541, 1440), Chart(form).Size)
            Make(form, J2000, 0, J2000.AddDays(182), 0, singleWheel:=True)
            Assert.Equal(New Size(541, 960), Chart(form).Size)
        End Using
    End Sub

    <Fact>
    Sub CancelOnMakeKeepsTheChart()
        Using form = Start()
            Make(form, J2000, 0, J2000, 0, singleWheel:=True)
            Dim before = Planets(form)
            Dim sun = before(0, 1).m_el
            Answer(Of Form2)(Sub(f) Click(f, "ButtonCancel"))
            Click(form, "ButtonMake")
            Assert.Same(before, Planets(form))
            Assert.Equal(sun, Planets(form)(0, 1).m_el)
            Assert.Equal(New Size(541, 960), Chart(form).Size)
        End Using
    End Sub

    <Fact>
    Sub OuterAndInnerChartsFollowTheDialog()
        Using form = Start()
            Make(form, J2000, 0, New Date(2000, 7, 1, 12, 0, 0), 0)
            Assert.Equal(280.369, Planets(form)(0, 1).m_el, 1.0)
            Assert.Equal(99.944, Planets(form)(1, 1).m_el, 1.0)
        End Using
    End Sub

    <Fact>
    Sub ReadingDescribesTheShownCharts()
        Using form = Start()
            Make(form, J2000, 0, J2000, 0)
            Dim text = Reading(form)
            Assert.Contains("太陽 は 山羊座 にあります", text)
            Assert.Contains("第1ハウス には", text)
            Assert.Contains("Inner Circle を見ます", text)
            Make(form, J2000, 0, J2000, 0, singleWheel:=True)
            Assert.DoesNotContain("Inner Circle を見ます", Reading(form))
            ' The twelfth house spans 0° and ends at 40°, and the Sun at 35° lies in it.
            Planets(form)(0, 0).m_hs = {40.0, 70, 100, 130, 160, 190, 220, 250, 280, 310, 340, 350}
            Planets(form)(0, 1).m_el = 35
            Assert.Contains("第12ハウス には " & vbCrLf & "太陽,", Reading(form))
        End Using
    End Sub

    <Fact>
    Sub RunRewindAndPauseMoveTheOuterChart()
        Using form = Start()
            Make(form, J2000, 0, J2000, 0)
            Dim inner = Planets(form)(1, 2).m_el
            Find(form, "TextBoxSpeed").Text = "2.0"
            Click(form, "ButtonRun")
            Pump(Function() Field(form, "time") > 0)
            Click(form, "ButtonPause")
            Dim time As Double = Field(form, "time")
            Dim moon = Planets(form)(0, 2).m_el
            ' Each tick adds 2 hours and redraws, even while paused.
            Assert.Equal(0.0, time Mod 7200)
            Dim shown = Chart(form)
            Pump(Function() Chart(form) IsNot shown)
            ' The chart it replaced has been released.
            Assert.Throws(Of ArgumentException)(Function() shown.Width)
            Assert.Equal(time, Field(form, "time"))
            Click(form, "ButtonRewind")
            Pump(Function() Field(form, "time") < time)
            Click(form, "ButtonPause")
            Assert.Equal(0.0, Field(form, "time") Mod 7200)
            Assert.Equal(inner, Planets(form)(1, 2).m_el)
            ' The animated outer chart is the one Make gives for that moment.
            Make(form, J2000.AddSeconds(time), 0, J2000, 0)
            Assert.Equal(moon, Planets(form)(0, 2).m_el, 0.000001)
            ' A speed that is not a number leaves the clock as it was.
            Find(form, "TextBoxSpeed").Text = ""
            Click(form, "ButtonRun")
            Assert.Equal(0.0, Field(form, "dt"))
        End Using
    End Sub

    <Fact>
    Sub ConjunctionAcrossZeroDegreesIsInBothGrids()
        Using form = Start()
            ' 2015-03-20 11:00 UT: the Sun at 359.5, the Moon at 0.3.
            Dim eclipse As New Date(2015, 3, 20, 11, 0, 0)
            Make(form, eclipse, 0, eclipse, 0)
            Assert.Equal(3, CType(Field(form, "asp"), Integer(,,))(0, 0, 1))
            Assert.Equal(3, CType(Field(form, "asp2"), Integer(,))(0, 1))
        End Using
    End Sub

    <Fact>
    Sub ExportSavesTheChartAsJpeg()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(dir)
        Using form = Start()
            Make(form, J2000, 0, J2000, 0)
            Dim path = IO.Path.Combine(dir, "chart.jpg")
            Export(form, path, "Save")
            Using img = Image.FromFile(path)
                Assert.Equal(Imaging.ImageFormat.Jpeg, img.RawFormat)
                Assert.Equal(New Size(541, 1440), img.Size)
            End Using
            Export(form, IO.Path.Combine(dir, "cancelled.jpg"), "Cancel")
            Assert.Equal(1, IO.Directory.GetFiles(dir).Length)
        End Using
    End Sub

    Private Function Reading(form As Form1) As String
        Dim text As String = Nothing
        Answer(Of Form3)(Sub(f)
                             text = Find(f, "TextBox1").Text
                             Click(f, "ButtonOK")
                         End Sub)
        Click(form, "ButtonReading")
        Return text
    End Function

    ''' <summary>Answers the SaveFileDialog: types path as the file name, then clicks button.</summary>
    Private Sub Export(form As Form1, path As String, button As String)
        Answer(Of Form)(Sub(f)
                            f.Controls.OfType(Of ComboBox)().First(Function(c) c.Text.EndsWith(".jpg")).Text = path
                            f.Controls.OfType(Of Button)().First(Function(b) b.Text = button).PerformClick()
                        End Sub)
        Click(form, "ButtonExport")
    End Sub

End Class
