' Supplies the main-signal-interval input for extraction measurements, built only from items that
' mark the virtual extraction start time and end time.
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes
Public Class MeasurementCreatorConfigurationForExtraction
    Inherits MeasurementCreatorConfiguration

    Protected Overrides Function GetInputFactoryForMainSignalInterval() As Algorithms.Management.SeveralItemsAlgorithmInputFactory(Of Values.ValueOfDouble)
        ' Only items of these two types pass the filter; the returned factory wraps it and exposes
        ' them as double values.
        Dim filter = New Algorithms.Management.FilterInputIncludeItemTypes(New ItemType() {StandardItemTypes.VirtualMeasurementExtractionStartTime, StandardItemTypes.VirtualMeasurementExtractionEndTime})
        Return New Algorithms.Management.SeveralItemsAlgorithmInputFactory(Of Values.ValueOfDouble)(filter)
    End Function

End Class
End Namespace
