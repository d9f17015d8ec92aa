''' <summary>
''' Sound chosen for a measurement state, with NoSound as the zero default.
''' </summary>
Public Enum MeasurementStateSound
    NoSound
    ConnectSound
    ErrorSound
    HintSound
    MeasurementReadySound
    MeasurementStartedSound
    MeasurementEndedSound
    CachedMeasurementSound
End Enum
