' Adds pre- and post-main-signal time intervals, in seconds with four significant digits, to a
' measurement through a MeasurementWrapper built on it. AddNonMainSignalIntervals is the single
' entry point. For an extracted measurement it takes the boundaries from the stored extraction
' start and stop times and the prepulse duration. Otherwise the pre interval ends at zero and the
' post interval starts at the stop trigger time from SignalTimeEvaluator. Each add step returns
' early when its interval type is already in the measurement, so calling again does not overwrite
' existing intervals.
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer
Imports Talbelia.Devices.Digitizer.PostProcessing

Public Class WaveVisualizationImprover
    ''' <summary>
    ''' The measurement whose item collection is read for existing intervals and extraction data; it
    ''' is set once in the constructor.
    ''' </summary>
    Private ReadOnly _measurement As SingleMeasurement

    Public Sub New(measurement As SingleMeasurement)
        _measurement = measurement
    End Sub

    ''' <summary>
    ''' Picks the extracted or the normal pair of boundaries; the pre step runs before the post
    ''' step, but neither uses the other's output.
    ''' </summary>
    Public Sub AddNonMainSignalIntervals()
        Dim wrapper As New MeasurementWrapper(_measurement)
        If wrapper.IsExtractedMeasurement Then
            AddPreMainSignalIntervalForExtractedMeasurement(wrapper)
            AddPostMainSignalIntervalForExtractedMeasurement(wrapper)
        Else
            AddPreMainSignalInterval(wrapper)
            AddPostMainSignalInterval(wrapper)
        End If
    End Sub

    Private Sub AddPreMainSignalIntervalForExtractedMeasurement(wrapper As MeasurementWrapper)
        ' Only the pre interval is checked, so the prepulse interval is never added when a pre
        ' interval already exists.
        If _measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.PreMainSignalInterval) Then Exit Sub

        Dim mainSignalStartTime As Double = GetExtractionStartTime()
        Dim prepulseDuration As Double = GetPrepulseDuration()
        ' Worked example: an extraction start of 2.0 s and a prepulse of 0.5 s give a pre interval
        ' from negative infinity to 1.5 s and a prepulse interval from 1.5 s to 2.0 s.
        Dim preMainSignalEndTime As Double = mainSignalStartTime - prepulseDuration

        ' A zero, negative or absent prepulse duration adds no prepulse interval, and the pre
        ' interval then runs right up to the extraction start.
        If prepulseDuration > 0 Then
            wrapper.SetTimeInterval(ItemTypes.PreMainSignalInterval, Sensors.Digitizer, New TimeIntervalData(Double.NegativeInfinity, preMainSignalEndTime), 4, StandardUnits.Second)
            wrapper.SetTimeInterval(ItemTypes.PrePulseTimeInterval, Sensors.Digitizer, New TimeIntervalData(preMainSignalEndTime, mainSignalStartTime), 4, StandardUnits.Second)
        Else
            wrapper.SetTimeInterval(ItemTypes.PreMainSignalInterval, Sensors.Digitizer, New TimeIntervalData(Double.NegativeInfinity, mainSignalStartTime), 4, StandardUnits.Second)
        End If
    End Sub

    Private Sub AddPostMainSignalIntervalForExtractedMeasurement(wrapper As MeasurementWrapper)
        If _measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.PostMainSignalInterval) Then Exit Sub

        ' With no stored end time this is 0, so the post interval then starts at 0 s.
        Dim extractionEndTime = GetExtractionStopTime
        wrapper.SetTimeInterval(ItemTypes.PostMainSignalInterval, Sensors.Digitizer, New TimeIntervalData(extractionEndTime, Double.PositiveInfinity), 4, StandardUnits.Second)
    End Sub

    Private Sub AddPreMainSignalInterval(wrapper As MeasurementWrapper)
        If _measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.PreMainSignalInterval) Then Exit Sub

        ' For a non-extracted measurement the main signal is taken to begin at time 0, so
        ' everything before it forms the pre interval.
        Dim preMainSignalEndTime As Double = 0

        wrapper.SetTimeInterval(ItemTypes.PreMainSignalInterval,
                                Sensors.Digitizer,
                                New TimeIntervalData(Double.NegativeInfinity, preMainSignalEndTime),
                                4,
                                StandardUnits.Second)
    End Sub

    Private Sub AddPostMainSignalInterval(wrapper As MeasurementWrapper)
        If _measurement.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.PostMainSignalInterval) Then Exit Sub

        'Use same algorithm as eLogMeter
        Dim evaluator As New SignalTimeEvaluator(_measurement)
        ' The post interval opens at the stop trigger time reported by SignalTimeEvaluator and
        ' runs to positive infinity.
        Dim mainSignalStopTime As Double = evaluator.GetSignalStopTriggerTime

        wrapper.SetTimeInterval(ItemTypes.PostMainSignalInterval,
                                Sensors.Digitizer,
                                New TimeIntervalData(mainSignalStopTime, Double.PositiveInfinity),
                                4,
                                StandardUnits.Second)
    End Sub

    ''' <summary>
    ''' Returns the stored extraction start time, or 0 when the item is missing; here and in the two
    ''' readers below, a result that is not a ValueOfDouble makes CType throw InvalidCastException.
    ''' </summary>
    Private Function GetExtractionStartTime() As Double
        Dim item = _measurement.MeasurementItemCollection.Items(StandardItemTypes.VirtualMeasurementExtractionStartTime).FirstOrDefault
        If item IsNot Nothing Then
            Return CType(item.Result, ValueOfDouble).Data
        End If
        Return 0
    End Function

    ''' <summary>
    ''' An absent duration reads as 0, which sends the caller down the branch that adds no prepulse
    ''' interval.
    ''' </summary>
    Private Function GetPrepulseDuration() As Double
        Dim item = _measurement.MeasurementItemCollection.Items(ItemTypes.PrePulseDuration).FirstOrDefault
        If item IsNot Nothing Then
            Return CType(item.Result, ValueOfDouble).Data
        End If
        Return 0
    End Function

    Private Function GetExtractionStopTime() As Double
        Dim item = _measurement.MeasurementItemCollection.Items(
            StandardItemTypes.VirtualMeasurementExtractionEndTime).FirstOrDefault
        If item IsNot Nothing Then
            Return CType(item.Result, ValueOfDouble).Data
        End If
        Return 0
    End Function

End Class
