' Contract for one trigger configuration: the channel and source watched, thresholds, time filters
' in samples, integration offsets in seconds, zero-initialisation block counts and the trigger
' level.
Option Strict On
Option Explicit On
Option Infer Off

Public Interface ITriggerSettings

    Property TriggerChannel As DigitizerInput
    Property StartThreshold() As Double
    Property StopThreshold() As Double
    Property RelativeStopThreshold() As Double
    Property StartTimeFilterSamples() As Integer
    Property StopTimeFilterSamples() As Integer
    Property IntegrationStartOffsetSeconds() As Double
    Property IntegrationStopOffsetSeconds() As Double
    Property InitialZeroInitBlockCount() As Integer
    Property SubsequentZeroInitBlockCount() As Integer
    Property MaxZeroRefineBlockCount() As Integer
    ''' <summary>
    ''' Auto, MMode and Standard are one value, so they cannot be told apart once stored; Undefined
    ''' is -1.
    ''' </summary>
    Property TriggerLevel() As TriggerLevel
    Property TriggerSource() As TriggerSource
    Property RealtimeUpdateBlockCount() As Integer

    Property IsDynamicStopTriggerEnabled() As Boolean

    Sub MergeFrom(triggerSettings As ITriggerSettings)

End Interface
