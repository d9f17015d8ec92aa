Imports Obdedex.MeasurementFramework.Measurement

Namespace Algorithms.Management

    ''' <summary>
    ''' Picks the input sets of an algorithm from the items of a measurement: one set per result to
    ''' compute, none where an input is missing.
    ''' </summary>
    Public Interface IMakeInputs

        Function MakeInputs(items As IEnumerable(Of MeasurementItem)) As IEnumerable(Of AlgorithmInputs)

    End Interface

End Namespace
