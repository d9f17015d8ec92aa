Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The time interval of the main signal from two numbers in seconds, in the order the input
    ''' filter names their item types: where it starts (the pre-pulse duration, an extraction start)
    ''' and where it ends (the total duration, an extraction end). A single number is the end of an
    ''' interval that starts at 0.
    ''' </summary>
    Public Class MainSignalIntervalAlgorithm
        Implements IAlgorithmBase

        Public Function Calculate(inputs As AlgorithmInputs) As ValueBase Implements IAlgorithmBase.Calculate
            If inputs Is Nothing Then Return Nothing
            Dim numbers = inputs.Values.OfType(Of ValueOfDouble)().Select(Function(v) v.Data).ToList()
            Select Case numbers.Count
                Case 0
                    Return Nothing
                Case 1
                    Return New ValueOfTimeInterval(New TimeIntervalData(0.0, numbers(0)), SignificantDigits.Four, StandardUnits.Second)
                Case Else
                    Return New ValueOfTimeInterval(New TimeIntervalData(numbers(0), numbers(1)), SignificantDigits.Four, StandardUnits.Second)
            End Select
        End Function

    End Class

End Namespace
