' Finds the TrimmedResultDataConverter resource through the target grid's resource lookup and sets
' its IncludeUnit switch from the message's Content value, but only when a target exists.
Option Strict On
Option Explicit On

Imports System.Windows
Imports Obdedex.MeasurementFramework.Converters
Imports Talbelia.AccuGold.ViewModel.Messages
Namespace Actions.DataGridActions

	Public Class UpdateUnitSettingsAction
		Inherits DataGridTriggerActionBase(Of UpdateUnitSettingsMessage)


		Protected Overrides Sub ExecuteAction()
			If Not Target Is Nothing Then

                Dim conv = TryCast(Target.FindResource("TrimmedResultDataConverter"), TrimmedResultDataConverter)
                conv.IncludeUnit = Message.Content
			End If
		End Sub


    End Class
End Namespace
