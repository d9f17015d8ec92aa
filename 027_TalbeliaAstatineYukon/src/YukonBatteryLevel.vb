''' <summary>
''' Battery charge levels, with Unknown as the default value, rising to High.
''' </summary>
Public Enum YukonBatteryLevel
    Unknown
    VeryLow
    Low
    Medium
    High
End Enum
