Imports System.Collections.ObjectModel
Imports Talbelia.Devices.AccuGold.Definitions

''' <summary>
''' An interface implemented by devices that can change their trigger level.
''' </summary>
Public Interface ICanChangeTheTriggerLevel
    ''' <summary>
    ''' The choices are listed in TriggerLevels.
    ''' </summary>
    Property TriggerLevel As TriggerLevel
    ReadOnly Property IsTriggerLevelEnabled As Boolean
    ReadOnly Property TriggerLevels As ObservableCollection(Of TriggerLevel)
End Interface
