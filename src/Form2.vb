Public Class Form2

    ''' <summary>
    ''' Outer Circle: the moment as local time at longitude GetLongitude1.
    ''' </summary>
    Public Function GetDateTime1() As Date
        Return DateTimePicker1.Value
    End Function

    ''' <summary>
    ''' Degrees east; Make takes (longitude Mod 180) / 360 of a day off the time.
    ''' </summary>
    Public Function GetLongitude1() As Double
        Return CDbl(NumericUpDown1.Value)
    End Function

    Public Function GetDateTime2() As Date
        Return DateTimePicker2.Value
    End Function

    Public Function GetLongitude2() As Double
        Return CDbl(NumericUpDown2.Value)
    End Function

    ''' <summary>
    ''' 0 for the double wheel, 1 for the single wheel (the outer chart alone).
    ''' </summary>
    Public Function GetChart() As Integer
        If RadioButtonSingle.Checked Then Return 1
        Return 0
    End Function

End Class
