''' <summary>
''' Length units for displaying DLP values: centimetres or metres.
''' </summary>
Public Enum DlpLengthUnit
    Centimeter
    Meter
End Enum
