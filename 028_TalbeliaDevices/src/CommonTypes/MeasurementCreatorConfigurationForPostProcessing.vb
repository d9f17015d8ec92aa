' Lists the parametrized algorithms for post-processing by joining the real-time measurement
' algorithms with the average-peak algorithms.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Algorithms.Management

Namespace CommonTypes
Partial Public Class MeasurementCreatorConfigurationForPostProcessing
    Inherits MeasurementCreatorConfiguration
    Public Overrides ReadOnly Property ParametrizedAlgorithms As ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)
        Get
            ' A new list is built on every read, with the other algorithms first and the
            ' average-peak ones after; callers cannot change either source through the read-only
            ' wrapper.
            Dim items = New List(Of MeasurementItemFromAlgorithmFactory)
            items.AddRange(OtherAlgorithmsForRealTimeMeasurement)
            items.AddRange(AveragePeakAlgorithms)
            Return New ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)(items)
        End Get
    End Property

End Class
End Namespace
