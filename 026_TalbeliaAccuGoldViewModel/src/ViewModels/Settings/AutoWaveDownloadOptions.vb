' Wave download choices, from always to never, with two length-limited options in between.
Namespace ViewModels.Settings
  Public Enum AutoWaveDownloadOptions
    Always
    MediumLengthOrLess
    ShortLengthOrLess
    Never
  End Enum
End Namespace
