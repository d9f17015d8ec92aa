' Answers a GetSelectedCellsMessage by copying the attached DataGrid's selected cells into the
' message, then invoking the action's callback.
Imports System.Windows.Controls
Imports Talbelia.AccuGold.ViewModel

Namespace Actions.DataGridActions
Public Class GetSelectedCellsAction

    Inherits DataGridTriggerActionBase(Of GetSelectedCellsMessage)

    Protected Overrides Sub ExecuteAction()
        If Target Is Nothing Then Return
        Me.Message.SelectedCells = Me.Target.SelectedCells
        Me.Callback.Invoke()
    End Sub
End Class
End Namespace
