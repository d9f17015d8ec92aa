Imports Obdedex.MeasurementFramework.Measurement

Namespace Algorithms.Management

    ''' <summary>
    ''' Selects the items of a measurement that may serve as one input of an algorithm.
    ''' </summary>
    Public Interface IFilterInput

        Function Filter(items As IEnumerable(Of MeasurementItem)) As IEnumerable(Of MeasurementItem)

    End Interface

End Namespace
