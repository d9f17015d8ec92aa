''' <summary>
''' Lists nine digitizer inputs, numbered 0 to 8; TriggerSettingsMapper picks its trigger channels
''' from them.
''' </summary>
Public Enum DigitizerInput
    kVD1    '0
    kVD2    '1
    kVD3    '2
    kVD4    '3
    Aux     '4
    Diode   '5
    Chamber '6
    Spare   '7
    mA      '8
End Enum
