''' <summary>
''' Measurement stack of a connection: manual, preset, or Undefined as the zero default.
''' </summary>
Public Enum ConnectionMeasurementStack
    Undefined
    ManualMode
    PresetMode
End Enum
