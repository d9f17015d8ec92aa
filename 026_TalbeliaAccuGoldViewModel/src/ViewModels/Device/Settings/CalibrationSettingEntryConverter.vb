' Turns a list of calibrations into a combo-box settings entry in which each case carries the
' calibration's Id as both its value and its case id, and the calibration's label as its text. The
' case whose Id matches the given selection is marked selected, and the first case is used when
' none matches.
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Settings
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace ViewModels.Device.Settings
    Public Class CalibrationSettingEntryConverter

        Public Shared Function Convert(elements As List(Of YukonCalibration), selectedElement As YukonCalibration, isSettingAvailable As Boolean) As SettingsEntryBase
            Dim groupId = New SettingsGroupId(ItemTypes.CalibrationGuid, GetAsLabelResource(My.Resources.DeviceSettingsResources.CalibrationSettingTitle))
            Dim cases As New List(Of SettingCase)
            Dim selectedCase As New SettingCase
            For Each calibration In elements
                ' Matches by Id only, so a different instance with an equal Id still counts as
                ' selected.
                Dim isSelected = calibration.Id = selectedElement?.Id
                Dim settingCase = New SettingCase(New Values.ValueOfString(calibration.Id), calibration.Id, GetAsLabelResource(calibration.Label), isSelected, isSettingAvailable)
                cases.Add(settingCase)
                If isSelected Then selectedCase = settingCase
            Next
            ' When no Id matched, the first case is treated as selected; an empty list makes First
            ' throw, so elements must hold at least one calibration.
            If selectedCase = Nothing Then selectedCase = cases.First()

            Return New ComboBoxSettingsEntry(groupId, cases, selectedCase)
        End Function

        ''' <summary>
        ''' Wraps a plain string in a LabelResource through a fresh manager on each call, so the
        ''' fixed key never collides between labels.
        ''' </summary>
        Private Shared Function GetAsLabelResource(value As String) As LabelResource
            Dim labelManager = New FixedLabelResourceManager()
            labelManager.AddOrSetLabel("tempId", value)
            Return labelManager.LabelResource("tempId")
        End Function

        Private Shared Function CanChangeSettings(state As YukonState) As Boolean
            Return KlondikeUiStateMapFactory.Default(state).SettingsMenuState = SettingsMenuState.CanChangeSettings
        End Function
    End Class
End Namespace
