Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports Talbelia.Devices.Digitizer

''' <summary>
''' An interface that allows a device to load a trigger settings configuration file.
''' </summary>
Public Interface ILoadTriggerSettingsConfiguration
    ReadOnly Property ConfigurationFilePath() As String
    ''' <summary>
    ''' Returns the loaded settings as a read-only list.
    ''' </summary>
    Function Load() As ReadOnlyCollection(Of TriggerSettings)

    ''' <summary>
    ''' Call before Load to see whether the file at ConfigurationFilePath can be loaded.
    ''' </summary>
    Function CanLoad() As Boolean
End Interface
