''' <summary>
''' Raw battery level text, plus charging and error flags.
''' </summary>
Public Structure RawBatteryData
    Public Property BatteryLevel As String
    Public Property BatteryIsCharging As Boolean
    Public Property BatteryHasError As Boolean
End Structure
