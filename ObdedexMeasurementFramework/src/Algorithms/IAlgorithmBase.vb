Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' An algorithm computes one result value from the input values an input factory picked out of
    ''' a measurement. One instance may serve many factories, so an algorithm keeps no state of its
    ''' own between calls.
    ''' </summary>
    Public Interface IAlgorithmBase

        ''' <summary>
        ''' The result, or Nothing where the inputs allow none (a missing wave, no pulse ...).
        ''' </summary>
        Function Calculate(inputs As AlgorithmInputs) As ValueBase

    End Interface

End Namespace
