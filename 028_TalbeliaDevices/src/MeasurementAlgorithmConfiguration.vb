' Measurement creator configuration that offers both average/peak and pulse algorithms; each read
' of the property builds a new read-only list.
Imports Obdedex.MeasurementFramework.Algorithms
Imports System.Collections.ObjectModel

Public Class MeasurementAlgorithmConfiguration
    Inherits MeasurementCreatorConfiguration
    Public Overrides ReadOnly Property ParametrizedAlgorithms As ReadOnlyCollection(Of Management.MeasurementItemFromAlgorithmFactory)
        Get
            Dim result = New List(Of Management.MeasurementItemFromAlgorithmFactory)

            ' Average/peak factories come first, then pulse ones, and the list keeps that order.
            result.AddRange(AveragePeakAlgorithms)
            result.AddRange(PulseAlgorithms)

            Return New ReadOnlyCollection(Of Management.MeasurementItemFromAlgorithmFactory)(result)
        End Get
    End Property
End Class
