''' <summary>
''' Shows the reading that Form1.DispText writes into TextBox1; OK closes it.
''' </summary>
Public Class Form3

End Class
