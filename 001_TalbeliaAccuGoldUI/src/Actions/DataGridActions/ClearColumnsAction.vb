' Empties the attached DataGrid's column list in response to a ClearColumnsMessage.
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace Actions.DataGridActions
Public Class ClearColumnsAction
    Inherits DataGridTriggerActionBase(Of ClearColumnsMessage)

    Protected Overrides Sub ExecuteAction()
        ' Does nothing if the attached element is not a DataGrid.
        If Target Is Nothing Then Return
        Target.Columns.Clear()
    End Sub
End Class
End Namespace
