Public Class StartTests

    <Fact>
    Sub StartUpDrawsTheDoubleChart()
        Using form = Start()
            Assert.NotNull(Chart(form))
            Assert.Equal(New Size(541, 1440), Chart(form).Size)
        End Using
    End Sub

End Class
