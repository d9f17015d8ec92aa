''' <summary>
''' Thresholds that decide when waveforms download automatically: always, or only up to a medium or
''' short length.
''' </summary>
Public Enum AutoWaveDownloadMode
    Always
    MediumLengthOrLess
    ShortLengthOrLess
End Enum
