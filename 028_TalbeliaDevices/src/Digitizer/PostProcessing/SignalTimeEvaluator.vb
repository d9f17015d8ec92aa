' Reads four time values from a measurement's item collection once, at construction: pre-pulse
' duration, total duration, duration and extraction start time. Missing items or non-double
' results come back as -1 and are then replaced, with negatives becoming 0 and duration and total
' duration filling in for each other. The getters return these stored values, and
' GetSignalFirstXPercentEndTime combines three of them into a point in time.
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer.PostProcessing
    Public Class SignalTimeEvaluator
        Private ReadOnly m_measurement As SingleMeasurement
        Private ReadOnly _totalDurationTime As Double
        Private ReadOnly _durationTime As Double
        Private ReadOnly _prepulseDurationTime As Double
        Private ReadOnly _extractionStartTime As Double

        Public Sub New(ByVal measurement As SingleMeasurement)
            m_measurement = measurement
            ' Each query takes the first item whose item type id matches, so duplicates after the
            ' first are ignored. An absent item gives Nothing, which GetTimeFromMeasurementItem
            ' turns into -1.
            Dim prepulseMeasurementItem = (From m In m_measurement.MeasurementItemCollection Where m.IdentifierTriple.ItemType.Id = ItemTypes.PrePulseDuration.Id).FirstOrDefault()
            Dim totalDurationMeasurementItem = (From m In m_measurement.MeasurementItemCollection Where m.IdentifierTriple.ItemType.Id = ItemTypes.TotalDuration.Id).FirstOrDefault()
            Dim durationMeasurementItem = (From m In m_measurement.MeasurementItemCollection Where m.IdentifierTriple.ItemType.Id = ItemTypes.Duration.Id).FirstOrDefault()
            Dim extractionStartTimeMeasurementItem = (From m In m_measurement.MeasurementItemCollection Where m.IdentifierTriple.ItemType.Id = StandardItemTypes.VirtualMeasurementExtractionStartTime.Id).FirstOrDefault()

            _prepulseDurationTime = GetTimeFromMeasurementItem(prepulseMeasurementItem)
            _totalDurationTime = GetTimeFromMeasurementItem(totalDurationMeasurementItem)
            _durationTime = GetTimeFromMeasurementItem(durationMeasurementItem)
            _extractionStartTime = GetTimeFromMeasurementItem(extractionStartTimeMeasurementItem)

            If _prepulseDurationTime < 0 Then
                _prepulseDurationTime = 0
            End If

            ' These checks must run in this order. If both values are negative, duration becomes 0
            ' here and the next checks copy it into total duration. With duration -1 and total
            ' 2.5, duration becomes 2.5. With duration 3 and total -1, total becomes 3.
            If _durationTime < 0 AndAlso _totalDurationTime < 0 Then
                _durationTime = 0
            End If

            If _durationTime < 0 Then
                _durationTime = _totalDurationTime
            End If

            If _totalDurationTime < 0 Then
                _totalDurationTime = _durationTime
            End If

            If _extractionStartTime < 0 Then
                _extractionStartTime = 0
            End If
        End Sub

        ''' <summary>
        ''' Returns -1 when the item is missing or its result is not a ValueOfDouble. The
        ''' constructor reads any negative value as absent.
        ''' </summary>
        Private Shared Function GetTimeFromMeasurementItem(ByVal m As MeasurementItem) As Double
            If m Is Nothing Then
                Return -1
            End If

            Dim result As Double = -1
            Dim valueOfDouble As Obdedex.MeasurementFramework.Values.ValueOfDouble = TryCast(m.Result, Obdedex.MeasurementFramework.Values.ValueOfDouble)

            If valueOfDouble IsNot Nothing Then
                result = valueOfDouble.Data
            End If

            Return result
        End Function

        Public Function GetSignalPrepulseTime() As Double
            Return _prepulseDurationTime
        End Function

        ''' <summary>
        ''' Gives total duration, which is duration when no usable total was found.
        ''' </summary>
        Public Function GetSignalStopTriggerTime() As Double
            Return _totalDurationTime
        End Function

        ''' <summary>
        ''' Adds percent times (duration plus pre-pulse) to the extraction start. With start 1,
        ''' duration 4, pre-pulse 0.5 and percent 0.1, the result is 1 + 0.1 * 4.5 = 1.45.
        ''' </summary>
        Public Function GetSignalFirstXPercentEndTime(ByVal percent As Double) As Double
            Return _extractionStartTime + percent * (_durationTime + _prepulseDurationTime)
        End Function
    End Class
End Namespace
