' Settings entry built from a toggle button group, whose IsEnabled is the visibility of its
' buttons.
Imports Obdedex.MeasurementFramework.Settings
Imports Obdedex.LogWrapper

Namespace ViewModels.Device.Settings
Public Class ToggleSettingsEntry

    Inherits SettingsEntryBase

    Private ReadOnly _buttonGroup As ToggleButtonGroup(Of SettingCase)

    Public ReadOnly Property ButtonGroup As ToggleButtonGroup(Of SettingCase)
        Get
            Return _buttonGroup
        End Get
    End Property

    Public Overrides Property IsEnabled As Boolean
        Get
            ' True when any button is visible, so an empty group reads as disabled.
            Return _buttonGroup.Buttons.Any(Function(x) x.IsVisible)
        End Get
        Set(value As Boolean)
            For Each button As ToggleButtonUICommand In _buttonGroup.Buttons
                ' Every button gets the same value, and only buttons whose visibility differs are
                ' written.
                If button.IsVisible <> value Then button.IsVisible = value
            Next
        End Set
    End Property

    Public Sub New(ByVal entryGroupId As SettingsGroupId, ByVal toggleGroup As ToggleButtonGroup(Of SettingCase))
        MyBase.New(entryGroupId, SettingCase.Empty)
        _buttonGroup = toggleGroup
    End Sub

End Class
End Namespace
