' Holds the start, stop and block-average zero-limit thresholds for one digitizer input channel as
' plain read-write properties, with no validation.
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer
Public Class ChannelThresholds

    Public Property DigitizerChannel As DigitizerInput

    Public Property RelativeStopThreshold As Double

    Public Property UpperZeroLimitOfBlockAverage As Double

    Public Property LowerZeroLimitOfBlockAverage As Double

    Public Property StartThreshold As Double

    Public Property StopThreshold As Double

End Class
End Namespace
