''' <summary>
''' Lifecycle states of a measurement, as IDigitizer.MeasurementState reports them.
''' </summary>
Public Enum AccuGoldMeasurementState

    None
    [New]
    Updated
    Finished
    Faulted

End Enum
