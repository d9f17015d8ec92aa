' Immutable pair of a settings group identifier and the toggle button group holding its cases,
' both set once in the constructor and exposed read-only.
Imports Obdedex.MeasurementFramework.Settings

Namespace ViewModels.Device.Settings
Public Class SettingGroup

    Private ReadOnly _groupId As SettingsGroupId
    Private ReadOnly _buttonGroup As ToggleButtonGroup(Of SettingCase)

    Public ReadOnly Property GroupId As SettingsGroupId
        Get
            Return _groupId
        End Get
    End Property

    Public ReadOnly Property ButtonGroup As ToggleButtonGroup(Of SettingCase)
        Get
            Return _buttonGroup
        End Get
    End Property

    Public Sub New(entryGroupId As SettingsGroupId, toggleGroup As ToggleButtonGroup(Of SettingCase))
        _groupId = entryGroupId
        _buttonGroup = toggleGroup
    End Sub

End Class
End Namespace
