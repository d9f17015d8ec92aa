Imports System.Windows.Controls
Imports Talbelia.AccuGold.ViewModel

Namespace Actions.DataGridActions
Public Class GetSelectedCellsAction

    Inherits DataGridTriggerActionBase(Of GetSelectedCellsMessage)

    Protected Overrides Sub ExecuteAction()
        If Target Is Nothing Then Return
        Dim selectedcells As IList(Of DataGridCellInfo) = Me.Target.SelectedCells
        ' The cells must be stored before the callback runs, because the sender reads them from
        ' the message inside it.
        Me.Message.SelectedCells = selectedcells
        Me.Callback.Invoke()
    End Sub
End Class
End Namespace
