' Battery charge levels, with Unknown as the default value.
Namespace Klondike
    Public Enum KlondikeBatteryLevel
        Unknown
        VeryLow
        Low
        Medium
        High
    End Enum
End Namespace
