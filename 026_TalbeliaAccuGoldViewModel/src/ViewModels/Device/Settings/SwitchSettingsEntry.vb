' A two-case setting exposed as a Boolean switch: the constructor picks the cases whose CaseId
' reads "True" and "False", IsChecked maps to selecting one of them, and OnLabel and OffLabel show
' their labels. IsEnabled is stored locally and raises a change notification on every set.
Imports System.Collections.Generic
Imports System.Linq
Imports Obdedex.MeasurementFramework.Settings

Namespace ViewModels.Device.Settings
    ''' <summary>
    ''' Settings entry with exactly two possible choices where one of them says 'True' and the other one 'False'.
    ''' </summary>
    Public Class SwitchSettingsEntry
        Inherits SettingsEntryBase

        Private ReadOnly _settingEntries As List(Of SettingCase)
        Private _trueSettingEntry As SettingCase
        Private _falseSettingEntry As SettingCase
        Private _isEnabled As Boolean

        Public Overrides Property IsEnabled As Boolean
            Get
                Return _isEnabled
            End Get
            Set(value As Boolean)
                _isEnabled = value
                RaisePropertyChanged(NameOf(IsEnabled))
            End Set
        End Property

        Public Property IsChecked As Boolean
            Get
                ' Compares by reference, so a selected case that is a different object from the
                ' stored true case counts as unchecked.
                Return SelectedEntry Is _trueSettingEntry
            End Get
            Set(value As Boolean)
                If value Then
                    SelectedEntry = _trueSettingEntry
                Else
                    SelectedEntry = _falseSettingEntry
                End If
                RaisePropertyChanged(NameOf(IsChecked))
            End Set
        End Property

        Public ReadOnly Property OnLabel As String
            Get
                Return _trueSettingEntry.LabelResource.Label
            End Get
        End Property

        Public ReadOnly Property OffLabel As String
            Get
                Return _falseSettingEntry.LabelResource.Label
            End Get
        End Property

        Public Sub New(groupId As SettingsGroupId, settingEntries As List(Of SettingCase), selectedSettingEntry As SettingCase)
            MyBase.New(groupId, selectedSettingEntry)
            ' Exactly two cases are required; a list of one, three or none throws
            ' ArgumentOutOfRangeException.
            If settingEntries.Count <> 2 Then
                Throw New ArgumentOutOfRangeException(NameOf(settingEntries))
            End If
            _settingEntries = settingEntries

            ' True.ToString() yields "True", so the case id must match that exact text; if no case
            ' matches, the field stays Nothing.
            _trueSettingEntry = settingEntries.Where(Function(x) x.CaseId = True.ToString()).FirstOrDefault()
            _falseSettingEntry = settingEntries.Where(Function(x) x.CaseId = False.ToString()).FirstOrDefault()

            ' The initial enabled state comes from the selected case's availability alone.
            _isEnabled = selectedSettingEntry.IsAvailable
        End Sub
    End Class
End Namespace
