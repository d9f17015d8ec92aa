' Holds a trigger source, a trigger level and their digitizer settings together as a plain record
' with settable properties.
Imports Talbelia.Devices.AccuGold.Definitions

Public Class TriggerMapEntry

    Public Property TriggerSource As AccuGold.Definitions.TriggerSource
    Public Property TriggerLevel As AccuGold.Definitions.TriggerLevel
    Public Property TriggerSettings As Digitizer.TriggerSettings

    Public Sub New()
        ' Nothing to do in here
    End Sub

    ''' <summary>
    ''' Fills all three properties; the parameterless constructor leaves them at their defaults.
    ''' </summary>
    Public Sub New(triggerSource As AccuGold.Definitions.TriggerSource, triggerLevel As AccuGold.Definitions.TriggerLevel, triggerSettings As Digitizer.TriggerSettings)
        Me.TriggerSource = triggerSource
        Me.TriggerLevel = triggerLevel
        Me.TriggerSettings = triggerSettings
    End Sub
End Class
