' Common base of every settings entry: a fixed group identifier, a selected case that raises
' change notification, and an IsEnabled that each derived entry maps onto its own buttons.
Imports Obdedex.MeasurementFramework.Settings
Imports Obdedex.LogWrapper

Namespace ViewModels.Device.Settings
Public MustInherit Class SettingsEntryBase
    Inherits GalaSoft.MvvmLight.ViewModelBase

    ReadOnly _groupId As SettingsGroupId
    Private _selectedEntry As SettingCase

    Public MustOverride Property IsEnabled As Boolean

    Public ReadOnly Property GroupId As SettingsGroupId
        Get
            Return _groupId
        End Get
    End Property

    Public Property SelectedEntry As SettingCase
        Get
            Return _selectedEntry
        End Get
        Set(value As SettingCase)
            _selectedEntry = value
            RaisePropertyChanged("SelectedEntry")
        End Set
    End Property

    ''' <summary>
    ''' The toggle and select-file entries both pass SettingCase.Empty as the initial case.
    ''' </summary>
    Protected Sub New(ByVal entryGroupId As SettingsGroupId, initialEntry As SettingCase)
        _groupId = entryGroupId
        _selectedEntry = initialEntry
    End Sub

End Class
End Namespace
