' Stores one Digitizer.TriggerSettings per pairing of trigger source and level. The key is a Tuple
' that CreateKey builds anew on each call; Tuple compares its items by value, so a fresh key finds
' an entry added earlier. Because the class inherits Dictionary, the base members stay usable
' beside these wrappers.
Imports Obdedex.LogWrapper
Imports Talbelia.Devices.AccuGold.Definitions

Public Class TriggerSettingsMap
    Inherits Dictionary(Of Tuple(Of TriggerSource, TriggerLevel), Digitizer.TriggerSettings)

    ''' <summary>
    ''' Throws ArgumentException if the pair is already present; use UpdateTriggerSettings to
    ''' replace an entry.
    ''' </summary>
    Public Sub AddTriggerSettings(triggerSource As TriggerSource, triggerLevel As TriggerLevel, triggerSettings As Digitizer.TriggerSettings)
        Add(CreateKey(triggerSource, triggerLevel),
            triggerSettings)
    End Sub

    Public Function ContainsTriggerSettings(triggerSource As TriggerSource, triggerLevel As TriggerLevel) As Boolean
        Return ContainsKey(CreateKey(triggerSource, triggerLevel))
    End Function

    ''' <summary>
    ''' Throws KeyNotFoundException for a missing pair, which is why TriggerSettingsMapUpdater calls
    ''' ContainsTriggerSettings first.
    ''' </summary>
    Public Function GetTriggerSettings(triggerSource As TriggerSource, triggerLevel As TriggerLevel) As Digitizer.TriggerSettings
        Return Item(CreateKey(triggerSource, triggerLevel))
    End Function

    Public Sub UpdateTriggerSettings(triggerSource As TriggerSource, triggerLevel As TriggerLevel, triggerSettings As Digitizer.TriggerSettings)
        ' Adds the pair if it is absent, otherwise replaces its settings.
        Item(CreateKey(triggerSource, triggerLevel)) = triggerSettings
    End Sub

    Private Function CreateKey(triggerSource As TriggerSource, triggerLevel As TriggerLevel) As Tuple(Of TriggerSource, TriggerLevel)
        Return New Tuple(Of TriggerSource, TriggerLevel)(triggerSource, triggerLevel)
    End Function

End Class
