Imports System.Collections.Generic
Imports Obdedex.MeasurementFramework.Settings

Namespace ViewModels.Device.Settings
    Public Class ComboBoxSettingsEntry
        Inherits SettingsEntryBase

        ''' <summary>
        ''' Backing field for IsEnabled; the constructor sets it directly, so the initial value
        ''' raises no change notification.
        ''' </summary>
        Private _isEnabled As Boolean
        ''' <summary>
        ''' Holds the list reference passed to the constructor, and Entries returns that same list.
        ''' </summary>
        Private _entries As List(Of SettingCase)

        Public Overrides Property IsEnabled As Boolean
            Get
                Return _isEnabled
            End Get
            Set(value As Boolean)
                _isEnabled = value
                ' Notifies on every assignment, even when the value is unchanged.
                RaisePropertyChanged(NameOf(IsEnabled))
            End Set
        End Property

        Public ReadOnly Property Entries As List(Of SettingCase)
            Get
                Return _entries
            End Get
        End Property

        ''' <summary>
        ''' selectedEntry must not be Nothing, because the constructor reads its IsAvailable.
        ''' </summary>
        Public Sub New(groupId As SettingsGroupId, entries As List(Of SettingCase), selectedEntry As SettingCase)
            MyBase.New(groupId, selectedEntry)
            _entries = entries
            ' Starts enabled only when the selected case is available.
            _isEnabled = selectedEntry.IsAvailable
        End Sub
    End Class
End Namespace
