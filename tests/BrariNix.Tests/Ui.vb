''' <summary>
''' Drives the program as a user does: a modal dialog is answered from Application.Idle, which its
''' own message loop raises once it is shown.
''' </summary>
Module Ui

    Function Find(f As Control, name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    Sub Click(f As Control, name As String)
        CType(Find(f, name), Button).PerformClick()
    End Sub

    ''' <summary>Runs act once on the first shown dialog of type T (any form but Form1).</summary>
    Sub Answer(Of T As Form)(act As Action(Of T))
        Dim h As EventHandler = Nothing
        h = Sub(s, e)
                Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso Not TypeOf x Is Form1)
                If f Is Nothing Then Return
                RemoveHandler Application.Idle, h
                act(f)
            End Sub
        AddHandler Application.Idle, h
    End Sub

    ''' <summary>Starts Form1 as the compiled Sub Main does, answering the start-up Form2 with Cancel.</summary>
    Function Start() As Form1
        Answer(Of Form2)(Sub(f) Click(f, "ButtonCancel"))
        Dim form As New Form1
        ' A redraw takes longer than the 100 ms tick under Mono, and then DoEvents keeps firing the
        ' timer and never returns; a slower tick lets Pump look at the form between ticks.
        CType(Field(form, "_Timer1"), Timer).Interval = 1000
        form.Show()
        Return form
    End Function

    ''' <summary>Clicks Make and fills Form2: outer and inner moment and longitude, and the chart kind.</summary>
    Sub Make(form As Form1, dat1 As Date, lon1 As Double, dat2 As Date, lon2 As Double, Optional singleWheel As Boolean = False)
        Answer(Of Form2)(Sub(f)
                             CType(Find(f, "DateTimePicker1"), DateTimePicker).Value = dat1
                             CType(Find(f, "NumericUpDown1"), NumericUpDown).Value = CDec(lon1)
                             CType(Find(f, "DateTimePicker2"), DateTimePicker).Value = dat2
                             CType(Find(f, "NumericUpDown2"), NumericUpDown).Value = CDec(lon2)
                             CType(Find(f, If(singleWheel, "RadioButtonSingle", "RadioButtonDouble")), RadioButton).Checked = True
                             Click(f, "ButtonOK")
                         End Sub)
        Click(form, "ButtonMake")
    End Sub

    ''' <summary>A private field of Form1, such as planets (row 0 the outer chart, row 1 the inner one).</summary>
    Function Field(form As Form1, name As String) As Object
        Return GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    Function Planets(form As Form1) As Planet(,)
        Return Field(form, "planets")
    End Function

    Function Chart(form As Form1) As Image
        Return CType(Find(form, "PictureBoxHS"), PictureBox).Image
    End Function

    ''' <summary>Lets the message loop, and so Timer1, run until done is true (a minute at most).</summary>
    Sub Pump(done As Func(Of Boolean))
        Dim sw = Diagnostics.Stopwatch.StartNew()
        While Not done() And sw.ElapsedMilliseconds < 60000
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
    End Sub

End Module
