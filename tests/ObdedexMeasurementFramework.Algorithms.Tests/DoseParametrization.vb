Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Algorithms
Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units

''' <summary>
''' Computes the dose (integral of the dose rate wave) of a virtual measurement or a region.
''' </summary>
Friend Class DoseParametrization
    Implements IParametrizeAVirtualMeasurement

    ''' <summary>
    ''' Wraps the given item types read-only; an empty array lists none.
    ''' </summary>
    Public Sub New(itemTypesToCopy As ItemType())
        Me.ItemTypesToCopy = New ReadOnlyCollection(Of ItemType)(itemTypesToCopy)
    End Sub

    ''' <summary>
    ''' Builds a new algorithm and factory on each read: one factory that integrates the
    ''' DoseRateWave item from Gy/s into Gy and yields a Dose item.
    ''' </summary>
    Public ReadOnly Property ParametrizedAlgorithms As ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory) Implements IParametrizeAVirtualMeasurement.ParametrizedAlgorithms
        Get
            Dim integral As New WaveIntegralAlgorithm(New Dictionary(Of AtomUnit, AtomUnit) From {{StandardUnits.GrayPerSecond, StandardUnits.Gray}})
            Return New ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)({New MeasurementItemFromAlgorithmFactory(integral, Dose, New WaveAlgorithmInputFactory(New FilterInputIncludeItemTypes(DoseRateWave)))})
        End Get
    End Property

    Public ReadOnly Property ItemTypesToCopy As ReadOnlyCollection(Of ItemType) Implements IParametrizeAVirtualMeasurement.ItemTypesToCopy

    ''' <summary>
    ''' The item type under which an extracted region reports its length; ExtractionTests expects
    ''' 0.3 s here for a window from 0.4 s to 0.7 s.
    ''' </summary>
    Public ReadOnly Property DurationItemType As ItemType Implements IParametrizeAVirtualMeasurement.DurationItemType
        Get
            Return Duration
        End Get
    End Property
End Class
