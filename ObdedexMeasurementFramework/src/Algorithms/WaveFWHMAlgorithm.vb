Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The full width at half maximum: the length of the interval the FWHM interval algorithm
    ''' finds, in seconds.
    ''' </summary>
    Public Class WaveFWHMAlgorithm
        Inherits WaveAlgorithmBase

        Private ReadOnly _interval As WaveFWHMIntervalAlgorithm

        Public Sub New(interval As WaveFWHMIntervalAlgorithm)
            _interval = interval
        End Sub

        Friend Overrides Function Calculate(wave As WaveSamples) As ValueBase
            Dim interval = TryCast(_interval.Calculate(wave), ValueOfTimeInterval)
            If interval Is Nothing Then Return Nothing
            Return New ValueOfDouble(interval.Data.EndTime - interval.Data.StartTime, SignificantDigits.Four, StandardUnits.Second)
        End Function

    End Class

End Namespace
