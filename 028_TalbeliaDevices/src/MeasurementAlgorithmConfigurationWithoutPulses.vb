' Measurement creator configuration limited to average/peak algorithms, chosen by the factory when
' the ion chamber triggers with wave mode off; each property read returns a new read-only list.
Imports Obdedex.MeasurementFramework.Algorithms
Imports Obdedex.MeasurementFramework.Units

Public Class MeasurementAlgorithmConfigurationWithoutPulses
    Inherits MeasurementCreatorConfiguration
    Public Overrides ReadOnly Property ParametrizedAlgorithms As _
        Collections.ObjectModel.ReadOnlyCollection _
            (Of Management.MeasurementItemFromAlgorithmFactory)
        Get
            Dim result = _
                New List(Of Management.MeasurementItemFromAlgorithmFactory)

            result.AddRange(AveragePeakAlgorithms)


            Return _
                New Collections.ObjectModel.ReadOnlyCollection(Of Management.MeasurementItemFromAlgorithmFactory)(result)

        End Get
    End Property
End Class
