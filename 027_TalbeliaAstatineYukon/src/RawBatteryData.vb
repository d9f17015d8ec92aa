''' <summary>
''' Carries raw battery readings: the level as text, plus charging and error flags.
''' </summary>
Public Structure RawBatteryData
    Public Property BatteryLevel As String
    Public Property BatteryIsCharging As Boolean
    Public Property BatteryHasError As Boolean
End Structure
