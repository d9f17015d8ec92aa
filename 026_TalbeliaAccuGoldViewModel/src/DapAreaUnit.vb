''' <summary>
''' Area units for displaying DAP values: square centimetres or square metres.
''' </summary>
Public Enum DapAreaUnit
    SquareCentimeter
    SquareMeter
End Enum
