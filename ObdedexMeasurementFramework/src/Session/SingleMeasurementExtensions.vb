Imports System.Runtime.CompilerServices
Imports Obdedex.MeasurementFramework.Values

Namespace Measurement

    Public Module SingleMeasurementExtensions

        ''' <summary>
        ''' When the measurement was taken: the value of its date-time item (the start time), or
        ''' Nothing when it has none.
        ''' </summary>
        <Extension>
        Public Function Timestamp(measurement As SingleMeasurement) As Date
            Dim value = measurement.MeasurementItemCollection.Select(Function(i) i.Result).OfType(Of ValueOfDateTime)().FirstOrDefault()
            Return If(value Is Nothing, Nothing, value.Data)
        End Function

    End Module

End Namespace
