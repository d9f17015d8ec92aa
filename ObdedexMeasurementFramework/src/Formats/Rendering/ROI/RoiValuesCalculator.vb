Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Formats.Rendering.ROI

    ''' <summary>
    ''' Computes the values of a region of interest (a time window) of a measurement: each wave is
    ''' cut to the window, and the algorithms of the standard parametrization run over the cut
    ''' waves and the other items. Beside their results come the window's duration and each wave's
    ''' mean over the window (zeros left out for the units in IgnoreZeroForUnitsCache).
    ''' </summary>
    Public Class RoiValuesCalculator

        ''' <summary>
        ''' The units whose waves are zero outside the exposure (kV, mA): their zeros do not count
        ''' in a wave's mean.
        ''' </summary>
        Public Shared ReadOnly Property IgnoreZeroForUnitsCache As New IgnoreZeroForUnitsCache()

        ''' <summary>
        ''' Holds the parametrization whose algorithms give the region's values; the program sets
        ''' it at start.
        ''' </summary>
        Public Shared ReadOnly Property RoiAlgorithmCalculatorBuilderStandardParametrization As New RoiAlgorithmCalculatorBuilder()

        ''' <summary>
        ''' The values of the items between the two times (in seconds).
        ''' </summary>
        Public Shared Function Calculate(items As IEnumerable(Of MeasurementItem), startTime As Double, endTime As Double) As RoiValues
            Dim windowItems = items.Select(Function(i) CutToWindow(i, startTime, endTime)).Where(Function(i) i IsNot Nothing).ToList()
            Dim parametrization = RoiAlgorithmCalculatorBuilderStandardParametrization.Parametrization

            Dim duration As MeasurementItem = Nothing
            Dim algorithmItems As New MeasurementItemCollection()
            If parametrization IsNot Nothing Then
                Dim first = items.FirstOrDefault()
                If first IsNot Nothing Then
                    duration = New MeasurementItem(New ValueOfDouble(endTime - startTime, SignificantDigits.Four, StandardUnits.Second), first.MeasurementDevice,
                                                   New Types.MeasurementItemIdentifierTriple(parametrization.DurationItemType, Types.SensorType.Empty(), first.IdentifierTriple.DeviceType))
                End If
                algorithmItems.AddRange(MeasurementItemFromAlgorithmFactory.CreateMeasurementItems(parametrization.ParametrizedAlgorithms, windowItems))
            End If

            Dim averageItems As New MeasurementItemCollection()
            For Each item In windowItems
                Dim wave = TryCast(item.Result, ValueOfWave)
                If wave Is Nothing Then Continue For
                Dim samples As IEnumerable(Of Single) = wave.Data.Wave
                If IgnoreZeroForUnitsCache.IgnoreUnits.Contains(wave.Unit) Then samples = samples.Where(Function(s) s <> 0)
                If Not samples.Any() Then Continue For
                averageItems.Add(New MeasurementItem(New ValueOfDouble(samples.Average(Function(s) CDbl(s)), wave.SignificantDigits, wave.Unit), item.MeasurementDevice, item.IdentifierTriple))
            Next

            Return New RoiValues(startTime, endTime, duration, algorithmItems, averageItems)
        End Function

        ''' <summary>
        ''' A wave item as a new item holding only the samples within the window (Nothing where no
        ''' sample lies in it); any other item as it is.
        ''' </summary>
        Private Shared Function CutToWindow(item As MeasurementItem, startTime As Double, endTime As Double) As MeasurementItem
            Dim wave = TryCast(item.Result, ValueOfWave)
            If wave Is Nothing OrElse wave.Data Is Nothing OrElse wave.Data.Wave Is Nothing Then Return item
            Dim data = wave.Data
            Dim tolerance = data.SampleInterval / 2
            Dim indices = Enumerable.Range(0, data.Wave.Length).Where(Function(i)
                                                                          Dim t = data.StartTime + i * data.SampleInterval
                                                                          Return t >= startTime - tolerance AndAlso t <= endTime + tolerance
                                                                      End Function).ToList()
            If indices.Count = 0 Then Return Nothing
            Dim cut As New WaveData(indices.Select(Function(i) data.Wave(i)).ToArray(), data.StartTime + indices(0) * data.SampleInterval, data.SampleInterval)
            Return New MeasurementItem(New ValueOfWave(cut, wave.SignificantDigits, wave.Unit), item.MeasurementDevice, item.IdentifierTriple)
        End Function

    End Class

    ''' <summary>
    ''' The units whose zero samples a region's mean leaves out.
    ''' </summary>
    Public Class IgnoreZeroForUnitsCache
        Public ReadOnly Property IgnoreUnits As New List(Of AtomUnit)
    End Class

    ''' <summary>
    ''' Holds the parametrization whose algorithms compute a region's values.
    ''' </summary>
    Public Class RoiAlgorithmCalculatorBuilder
        Public Property Parametrization As IParametrizeAVirtualMeasurement
    End Class

    ''' <summary>
    ''' The values of one region of interest.
    ''' </summary>
    Public Class RoiValues

        Public Sub New(startTime As Double, endTime As Double, duration As MeasurementItem, algorithmItems As MeasurementItemCollection, averageItems As MeasurementItemCollection)
            Me.StartTime = startTime
            Me.EndTime = endTime
            Me.Duration = duration
            Me.AlgorithmItems = algorithmItems
            Me.AverageItems = averageItems
        End Sub

        Public ReadOnly Property StartTime As Double
        Public ReadOnly Property EndTime As Double
        ''' <summary>
        ''' The window's length, or Nothing without a parametrization.
        ''' </summary>
        Public ReadOnly Property Duration As MeasurementItem
        ''' <summary>
        ''' The results of the parametrization's algorithms over the window.
        ''' </summary>
        Public ReadOnly Property AlgorithmItems As MeasurementItemCollection
        ''' <summary>
        ''' Each wave's mean over the window, under the wave's own identifier.
        ''' </summary>
        Public ReadOnly Property AverageItems As MeasurementItemCollection

    End Class

End Namespace
