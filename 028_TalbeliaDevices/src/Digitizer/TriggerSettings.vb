Namespace Digitizer

    ''' <summary>
    ''' The trigger settings of one trigger source and level: the channel that triggers, its start
    ''' and stop thresholds and time filters, the integration offsets and the zeroing block counts.
    ''' </summary>
    Public Class TriggerSettings
        Implements ITriggerSettings

        ''' <summary>
        ''' These are plain settable values with no validation, so the relation between start and
        ''' stop thresholds and the sign of the counts depend on whoever fills them.
        ''' </summary>
        Public Property TriggerChannel As DigitizerInput Implements ITriggerSettings.TriggerChannel
        Public Property StartThreshold As Double Implements ITriggerSettings.StartThreshold
        Public Property StopThreshold As Double Implements ITriggerSettings.StopThreshold
        Public Property RelativeStopThreshold As Double Implements ITriggerSettings.RelativeStopThreshold
        Public Property StartTimeFilterSamples As Integer Implements ITriggerSettings.StartTimeFilterSamples
        Public Property StopTimeFilterSamples As Integer Implements ITriggerSettings.StopTimeFilterSamples
        Public Property IntegrationStartOffsetSeconds As Double Implements ITriggerSettings.IntegrationStartOffsetSeconds
        Public Property IntegrationStopOffsetSeconds As Double Implements ITriggerSettings.IntegrationStopOffsetSeconds
        Public Property InitialZeroInitBlockCount As Integer Implements ITriggerSettings.InitialZeroInitBlockCount
        Public Property SubsequentZeroInitBlockCount As Integer Implements ITriggerSettings.SubsequentZeroInitBlockCount
        Public Property MaxZeroRefineBlockCount As Integer Implements ITriggerSettings.MaxZeroRefineBlockCount
        ''' <summary>
        ''' TriggerLevel and TriggerSource say which source and level these settings belong to;
        ''' MergeFrom overwrites them too.
        ''' </summary>
        Public Property TriggerLevel As TriggerLevel Implements ITriggerSettings.TriggerLevel
        Public Property TriggerSource As TriggerSource Implements ITriggerSettings.TriggerSource
        Public Property RealtimeUpdateBlockCount As Integer Implements ITriggerSettings.RealtimeUpdateBlockCount
        Public Property IsDynamicStopTriggerEnabled As Boolean Implements ITriggerSettings.IsDynamicStopTriggerEnabled

        ''' <summary>
        ''' Copies every value of the given settings over the current ones.
        ''' </summary>
        Public Sub MergeFrom(triggerSettings As ITriggerSettings) Implements ITriggerSettings.MergeFrom
            ' Every property is copied one by one, so a property added to this class must also be
            ' added here, or merges keep its old value. triggerSettings must not be Nothing, or
            ' the first read throws. The properties are auto-properties with no side effects, so
            ' the order of the assignments does not matter. After the merge, this object also
            ' reports the source's TriggerLevel and TriggerSource.
            TriggerChannel = triggerSettings.TriggerChannel
            StartThreshold = triggerSettings.StartThreshold
            StopThreshold = triggerSettings.StopThreshold
            RelativeStopThreshold = triggerSettings.RelativeStopThreshold
            StartTimeFilterSamples = triggerSettings.StartTimeFilterSamples
            StopTimeFilterSamples = triggerSettings.StopTimeFilterSamples
            IntegrationStartOffsetSeconds = triggerSettings.IntegrationStartOffsetSeconds
            IntegrationStopOffsetSeconds = triggerSettings.IntegrationStopOffsetSeconds
            InitialZeroInitBlockCount = triggerSettings.InitialZeroInitBlockCount
            SubsequentZeroInitBlockCount = triggerSettings.SubsequentZeroInitBlockCount
            MaxZeroRefineBlockCount = triggerSettings.MaxZeroRefineBlockCount
            TriggerLevel = triggerSettings.TriggerLevel
            TriggerSource = triggerSettings.TriggerSource
            RealtimeUpdateBlockCount = triggerSettings.RealtimeUpdateBlockCount
            IsDynamicStopTriggerEnabled = triggerSettings.IsDynamicStopTriggerEnabled
        End Sub

    End Class

End Namespace
