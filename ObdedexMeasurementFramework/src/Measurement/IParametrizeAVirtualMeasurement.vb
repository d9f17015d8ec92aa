Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Types

Namespace Measurement
    ''' <summary>
    ''' Says how a virtual measurement is cut out of a measurement: which items it takes over
    ''' unchanged, which item type holds its duration, and the algorithms that compute its
    ''' results.
    ''' </summary>
    Public Interface IParametrizeAVirtualMeasurement
        ReadOnly Property ItemTypesToCopy As ReadOnlyCollection(Of ItemType)
        ReadOnly Property DurationItemType As ItemType
        ReadOnly Property ParametrizedAlgorithms As ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)
    End Interface
End Namespace
