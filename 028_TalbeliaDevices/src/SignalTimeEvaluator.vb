' Reads up to four timing results from a measurement once, at construction: prepulse duration,
' total duration, duration and virtual extraction start. It normalises missing or negative values
' and then answers every query from the cached fields. Later changes to the measurement's items
' are not seen. GetTimeFromMeasurementItem reports "missing" as -1, and the constructor turns that
' into a usable fallback.
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports System.Linq

Public Class SignalTimeEvaluator

    Private _measurement As SingleMeasurement
    Private _totalDurationTime As Double
    Private _durationTime As Double
    Private _prepulseDurationTime As Double
    Private _extractionStartTime As Double

    ''' <summary>
    ''' Initializes a new instance of the <see cref="SignalTimeEvaluator" /> class.
    ''' </summary>
    ''' <param name="measurement">The measurement.</param>
    ''' <remarks></remarks>
    Public Sub New(measurement As SingleMeasurement)
        _measurement = measurement

        ' FirstOrDefault yields Nothing when no item has that type, and the first match when
        ' several do.
        Dim prepulseDuration As MeasurementItem =
                _measurement.MeasurementItemCollection.Where(Function(m) m.IdentifierTriple.ItemType.Id =
                ItemTypes.PrePulseDuration.Id).FirstOrDefault()
        Dim totalDuration As MeasurementItem =
                _measurement.MeasurementItemCollection.Where(Function(m) m.IdentifierTriple.ItemType.Id =
                ItemTypes.TotalDuration.Id).FirstOrDefault()
        Dim duration As MeasurementItem =
                _measurement.MeasurementItemCollection.Where(Function(m) m.IdentifierTriple.ItemType.Id =
                ItemTypes.Duration.Id).FirstOrDefault()
        Dim xPercentTime As MeasurementItem =
                _measurement.MeasurementItemCollection.Where(Function(m) m.IdentifierTriple.ItemType.Id =
                StandardItemTypes.VirtualMeasurementExtractionStartTime.Id).FirstOrDefault()

        ' Any item that is missing or whose result is not a double comes back as -1.0 here.
        _prepulseDurationTime = GetTimeFromMeasurementItem(prepulseDuration)
        _totalDurationTime = GetTimeFromMeasurementItem(totalDuration)
        _durationTime = GetTimeFromMeasurementItem(duration)
        _extractionStartTime = GetTimeFromMeasurementItem(xPercentTime)

        ' A real negative value is treated the same as a missing one and clamped to zero.
        If _prepulseDurationTime < 0 Then
            _prepulseDurationTime = 0
        End If

        ' The order matters: both missing gives duration 0, which the next blocks copy into total.
        ' If only one is missing, it takes the other's value. For example, duration -1 and total
        ' 0.8 leave both at 0.8.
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

    Private Function GetTimeFromMeasurementItem(m As MeasurementItem) As Double
        If m Is Nothing Then
            Return -1.0
        End If

        Dim time As Double = -1.0
        ' A result of any other value type leaves the time at the -1.0 marker.
        Dim valueOfDouble As ValueOfDouble = TryCast(m.Result, ValueOfDouble)
        If valueOfDouble IsNot Nothing Then
            time = valueOfDouble.Data
        End If

        Return time
    End Function

    ''' <summary>
    ''' Returns time of end of prepulse
    ''' </summary>
    ''' <returns>Time.</returns>
    ''' <remarks></remarks>
    Public Function GetSignalPrepulseTime() As Double
        Return _prepulseDurationTime
    End Function

    ''' <summary>
    ''' Returns time of end of trigger.
    ''' </summary>
    ''' <returns>Time.</returns>
    ''' <remarks></remarks>
    Public Function GetSignalStopTriggerTime() As Double
        Return _totalDurationTime
    End Function

    ''' <summary>
    ''' Returns time where given percent of total duration is done
    ''' </summary>
    ''' <param name="percent">Percentage (i.e. 0.9 for 90%)</param>
    ''' <returns>Time</returns>
    ''' <remarks></remarks>
    Public Function GetSignalFirstXPercentEndTime(percent As Double)
        ' The base is duration plus prepulse, offset by the extraction start. For example, start
        ' 0.1, duration 0.5, prepulse 0.2 and percent 0.9 give 0.1 + 0.9 × 0.7 = 0.73.
        Return _extractionStartTime + percent * (_durationTime + _prepulseDurationTime)
    End Function
End Class
