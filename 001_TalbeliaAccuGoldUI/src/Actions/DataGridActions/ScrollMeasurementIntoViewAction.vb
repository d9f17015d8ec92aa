' Scrolls the attached DataGrid so the row for the item carried in the message comes into view.
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace Actions.DataGridActions
Public Class ScrollMeasurementIntoViewAction
    Inherits DataGridTriggerActionBase(Of ScrollMeasurementIntoViewMessage)

    Protected Overrides Sub ExecuteAction()
        If Target Is Nothing Then Return
        Me.Target.ScrollIntoView(Me.Message.Content)
    End Sub
End Class
End Namespace
