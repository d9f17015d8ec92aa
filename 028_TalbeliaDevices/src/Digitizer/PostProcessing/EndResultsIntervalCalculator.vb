' Derives, from a pulse's trigger sample count and sample interval, the sample shifts that bound
' the end-results window, and whether the pulse is long enough to use them.
Imports System

Namespace Digitizer.PostProcessing
  ''' <summary>
  ''' Calculate the time intervall for the end results
  ''' </summary>
  Public Class EndResultsIntervalCalculator
    Private Const FiveMilliseconds As Double = 0.005
    Private Const FifteenPercent As Double = 0.15

    Private ReadOnly Property _TriggerSampleCount As Long
    Private ReadOnly Property _SampleInterval As Double

    Public Sub New(triggerSampleCount As Long, sampleInterval As Double)
      _TriggerSampleCount = triggerSampleCount
      _SampleInterval = sampleInterval
    End Sub


    Public Function Calculate() As EndResultsInterval
      '15% values

      ' 5 msec values
      Dim pulseLength As Double  'seconds
      Dim last15PercentCount As Double
      Dim fiveMilliSecondsCount As Double
      Dim intervalStopSampleShift As Double
      Dim intervalStartSampleShift As Double
      Dim isValid As Boolean

      pulseLength = _TriggerSampleCount * _SampleInterval
      ' This is the last 15% of the pulse, capped at one second and converted to samples. For
      ' example, 2000 samples at 0.0001 s give a 0.2 s pulse and 300 samples here, plus 50 samples
      ' for five milliseconds. That gives a stop shift of -50 and a start shift of 2000 - 300 - 50
      ' = 1650, and the interval is valid because 0.2 > 0.1.
      last15PercentCount = Math.Min(pulseLength * FifteenPercent, 1.0) / _SampleInterval
      fiveMilliSecondsCount = FiveMilliseconds / _SampleInterval

      intervalStopSampleShift = -fiveMilliSecondsCount
      intervalStartSampleShift = _TriggerSampleCount - last15PercentCount - Math.Abs(intervalStopSampleShift)

      ' pulse greater than 100 msec
      isValid = pulseLength > 0.1

      Return New EndResultsInterval(intervalStartSampleShift, intervalStopSampleShift, isValid)
    End Function

  End Class
End Namespace
