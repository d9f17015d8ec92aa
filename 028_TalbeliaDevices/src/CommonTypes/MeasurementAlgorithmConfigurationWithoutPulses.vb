' Gives a measurement-creator configuration whose algorithm list holds only the entries of
' AveragePeakAlgorithms, with no other algorithm factories.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions
Namespace CommonTypes
Public Class MeasurementAlgorithmConfigurationWithoutPulses
    Inherits MeasurementCreatorConfiguration

    Public Overrides ReadOnly Property ParametrizedAlgorithms As ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)
        Get
            ' Each read builds a fresh list from AveragePeakAlgorithms and wraps it read-only, so
            ' callers cannot add entries to it or remove them.
            Dim List As New List(Of MeasurementItemFromAlgorithmFactory)
            List.AddRange(AveragePeakAlgorithms)
            Return New ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)(List)
        End Get
    End Property

End Class
End Namespace
