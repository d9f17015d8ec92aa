' Switch entry that follows a combo-box setting: whenever that setting's selection changes to the
' target case, the switch is forced on and disabled, and any other selection re-enables it.
Imports Obdedex.MeasurementFramework.Settings

Namespace ViewModels.Device.Settings
    Public Class EnabledBasedOnReferenceSwitchSettingsEntry
        Inherits SwitchSettingsEntry

        Private ReadOnly _referenceSetting As ComboBoxSettingsEntry
        Private ReadOnly _targetCaseId As String

        Public Sub New(groupId As SettingsGroupId, settingEntries As List(Of SettingCase), selectedSettingEntry As SettingCase, referenceSetting As ComboBoxSettingsEntry, targetCaseId As String)
            MyBase.New(groupId, settingEntries, selectedSettingEntry)

            Me._referenceSetting = referenceSetting
            Me._targetCaseId = targetCaseId
            AddHandler Me._referenceSetting.PropertyChanged, AddressOf OnReferenceSettingPropertyChangedEvent

        End Sub

        Private Sub OnReferenceSettingPropertyChangedEvent(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
            If e.PropertyName Is NameOf(SelectedEntry) Then
                ' Re-enabling leaves IsChecked as it was, so a switch that was forced on stays on
                ' until it is changed; the reference selection present at construction is not
                ' evaluated here.
                If _referenceSetting.SelectedEntry.CaseId = _targetCaseId Then
                    Me.IsChecked = True
                    Me.IsEnabled = False
                Else
                    Me.IsEnabled = True
                End If
            End If
        End Sub

    End Class

End Namespace
