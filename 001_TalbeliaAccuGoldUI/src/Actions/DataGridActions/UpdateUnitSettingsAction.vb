' Sets whether the grid's TrimmedResultDataConverter resource includes the unit in its output,
' taking IncludeUnit straight from the message content.
Imports System.Windows.Controls
Imports Obdedex.MeasurementFramework.Converters
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace Actions.DataGridActions
    Public Class UpdateUnitSettingsAction
        Inherits DataGridTriggerActionBase(Of UpdateUnitSettingsMessage)

        Protected Overrides Sub ExecuteAction()
            If Target Is Nothing Then Return

            Dim converter = TryCast(Target.FindResource("TrimmedResultDataConverter"), TrimmedResultDataConverter)
            converter.IncludeUnit = Message.Content
        End Sub
    End Class
End Namespace
