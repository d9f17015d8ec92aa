Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The time interval in which a wave stays at or above half its maximum: from where it first
    ''' rises to half the maximum to where it last falls below it, both crossings interpolated
    ''' linearly between the samples around them.
    ''' </summary>
    Public Class WaveFWHMIntervalAlgorithm
        Inherits WaveAlgorithmBase

        Private ReadOnly _maximum As WaveMaxValueAlgorithm

        Public Sub New(maximum As WaveMaxValueAlgorithm)
            _maximum = maximum
        End Sub

        Friend Overrides Function Calculate(wave As WaveSamples) As ValueBase
            Dim maximum = TryCast(_maximum.Calculate(wave), ValueOfDouble)
            If maximum Is Nothing OrElse maximum.Data <= 0 Then Return Nothing
            Dim half = maximum.Data / 2
            Dim s = wave.Samples
            Dim first = Array.FindIndex(s, Function(v) v >= half)
            Dim last = Array.FindLastIndex(s, Function(v) v >= half)

            Dim startTime = wave.TimeOf(first)
            If first > 0 Then startTime = Crossing(wave, first - 1, first, half)
            Dim endTime = wave.TimeOf(last)
            If last < s.Length - 1 Then endTime = Crossing(wave, last, last + 1, half)

            Return New ValueOfTimeInterval(New TimeIntervalData(startTime, endTime), SignificantDigits.Four, StandardUnits.Second)
        End Function

        ''' <summary>
        ''' The time between samples a and b = a + 1 at which the straight line through them has the
        ''' given level.
        ''' </summary>
        Private Shared Function Crossing(wave As WaveSamples, a As Integer, b As Integer, level As Double) As Double
            Dim ya = wave.Samples(a)
            Dim yb = wave.Samples(b)
            If yb = ya Then Return wave.TimeOf(a)
            Return wave.TimeOf(a) + (level - ya) / (yb - ya) * wave.SampleInterval
        End Function

    End Class

End Namespace
