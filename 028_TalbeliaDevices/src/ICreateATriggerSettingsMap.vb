''' <summary>
''' Provides a mechanism for a device to produce an max TriggerSettings
''' </summary>
Public Interface ICreateATriggerSettingsMap
    ''' <summary>
    ''' Returns the device's trigger settings map.
    ''' </summary>
    Function Create() As TriggerSettingsMap
End Interface
