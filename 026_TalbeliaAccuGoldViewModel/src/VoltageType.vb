''' <summary>
''' Voltage kinds: peak, average, or practical peak.
''' </summary>
Public Enum VoltageType
    PeakVoltage
    AverageVoltage
    PracticalPeakVoltage
End Enum
