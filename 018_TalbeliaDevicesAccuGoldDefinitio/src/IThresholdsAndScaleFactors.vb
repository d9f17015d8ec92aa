' Contract for per-input start and stop thresholds, zero limits of the block average and scale
' factors, each indexed by a DigitizerInput and exposed together as a two-dimensional array of
' doubles.
Option Strict On
Option Explicit On
Option Infer Off

Public Interface IThresholdsAndScaleFactors

    ReadOnly Property BaseArray As Double(,)
    ''' <summary>
    ''' As the default property, obj(input) reads whether that input is relevant.
    ''' </summary>
    Default ReadOnly Property IsRelevant(input As DigitizerInput) As Boolean

    Property RelativeStopThreshold(input As DigitizerInput) As Double
    Property UpperZeroLimitOfBlockAverage(input As DigitizerInput) As Double
    Property LowerZeroLimitOfBlockAverage(input As DigitizerInput) As Double
    Property StartThreshold(input As DigitizerInput) As Double
    Property StopThreshold(input As DigitizerInput) As Double
    ''' <summary>
    ''' Modes can't be set through this interface; Absolute and BlockAverage are one value.
    ''' </summary>
    ReadOnly Property StartThresholdMode(input As DigitizerInput) As TriggerThreshold
    ReadOnly Property StopThresholdMode(input As DigitizerInput) As TriggerThreshold
    Property ScaleFactor(input As DigitizerInput) As Double

    Sub ClearTriggers()
    Sub MakeAllSensorsIrrelevant()

End Interface
