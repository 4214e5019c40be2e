''' <summary>
''' Holds one record of four strings, two integer arrays and a 2-D string table, cloning each array
''' argument so later changes to the caller's arrays are not seen here.
''' </summary>
Public Class Mean
    Public name As String
    Public base As String
    Public thing As String
    Public body As String
    Public depend() As Integer
    Public decan() As Integer
    Public word(,) As String

    Public Sub New(ByVal n As String, ByVal bs As String, ByVal t As String, ByVal bd As String, ByVal dp() As Integer, ByVal da() As Integer, wd(,) As String)
        Me.name = n.Clone()
        Me.base = bs.Clone()
        Me.thing = t.Clone()
        Me.body = bd.Clone()
        Me.depend = dp.Clone()
        Me.decan = da.Clone()
        Me.word = wd.Clone()
    End Sub
End Class
