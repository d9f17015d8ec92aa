' Pairs a list of selected cells with a flag marking whether their row counts as complete.
Namespace Helpers.Session

    Friend Class SelectedRow
        Public IsRowComplete As Boolean
        Public Cells As List(Of SelectedCell)

        Public Sub New(isRowComplete As Boolean, cells As List(Of SelectedCell))
            Me.IsRowComplete = isRowComplete
            Me.Cells = cells
        End Sub
    End Class
End Namespace
