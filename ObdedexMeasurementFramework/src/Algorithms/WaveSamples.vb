Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The samples of a wave value as numbers with their timing and unit: sample i lies at
    ''' StartTime + i * SampleInterval.
    ''' </summary>
    Friend Class WaveSamples

        Public Sub New(samples As Double(), startTime As Double, sampleInterval As Double, unit As AtomUnit, significantDigits As Integer)
            Me.Samples = samples
            Me.StartTime = startTime
            Me.SampleInterval = sampleInterval
            Me.Unit = unit
            Me.SignificantDigits = significantDigits
        End Sub

        Public ReadOnly Property Samples As Double()
        Public ReadOnly Property StartTime As Double
        Public ReadOnly Property SampleInterval As Double
        Public ReadOnly Property Unit As AtomUnit
        Public ReadOnly Property SignificantDigits As Integer

        ''' <summary>
        ''' The wave of a ValueOfWave; Nothing for any other value or a wave without samples.
        ''' </summary>
        Public Shared Function FromValue(value As ValueBase) As WaveSamples
            Dim wave = TryCast(value, ValueOfWave)
            If wave Is Nothing OrElse wave.Data Is Nothing OrElse wave.Data.Wave Is Nothing Then Return Nothing
            Dim data = wave.Data
            If data.Wave.Count = 0 Then Return Nothing
            Return New WaveSamples(data.Wave.Select(Function(s) CDbl(s)).ToArray(), data.StartTime, data.SampleInterval, wave.Unit, wave.SignificantDigits)
        End Function

        Public Function TimeOf(index As Integer) As Double
            Return StartTime + index * SampleInterval
        End Function

        ''' <summary>
        ''' The indices of the samples that lie between the two times (both included).
        ''' </summary>
        Public Function IndicesBetween(fromTime As Double, toTime As Double) As IEnumerable(Of Integer)
            Dim tolerance = SampleInterval / 2
            Return Enumerable.Range(0, Samples.Length).Where(Function(i) TimeOf(i) >= fromTime - tolerance AndAlso TimeOf(i) <= toTime + tolerance)
        End Function

        ''' <summary>
        ''' The sum of the samples times the sample interval (each sample stands for one interval).
        ''' </summary>
        Public Shared Function Integrate(values As IEnumerable(Of Double), sampleInterval As Double) As Double
            Return values.Sum() * sampleInterval
        End Function

    End Class

End Namespace
