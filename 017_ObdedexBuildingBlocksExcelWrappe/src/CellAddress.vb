''' <summary>
''' Holds an x and y integer pair as Item1 and Item2, inheriting Tuple's value equality.
''' </summary>
Public Class CellAddress
    Inherits Tuple(Of Integer, Integer)

    Public Sub New(ByVal x As Integer, ByVal y As Integer)
        MyBase.New(x, y)
    End Sub
End Class
