''' <summary>
''' Lists the selectable end-of-exposure delays, from minimum up to eight seconds.
''' </summary>
Public Enum EndOfExposureDelay
    Minimum
    ThreeSeconds
    FiveSeconds
    EightSeconds
End Enum
