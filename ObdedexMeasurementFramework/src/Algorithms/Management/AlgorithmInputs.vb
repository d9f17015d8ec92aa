Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms.Management

    ''' <summary>
    ''' One set of input values an input factory picked for an algorithm, with the item the result
    ''' belongs to (its sensor and device name the result unless an output sensor is given).
    ''' </summary>
    Public Class AlgorithmInputs

        Public Sub New(values As IEnumerable(Of ValueBase), sourceItem As MeasurementItem, Optional outputSensorType As SensorType = Nothing, Optional denominatorPrefix As SIMetricPrefix = Nothing)
            Me.Values = New ReadOnlyCollection(Of ValueBase)(values.ToList())
            Me.SourceItem = sourceItem
            Me.OutputSensorType = outputSensorType
            Me.DenominatorPrefix = denominatorPrefix
        End Sub

        ''' <summary>
        ''' The input values in the order the factory defines; a slot may be Nothing where an
        ''' optional input is missing.
        ''' </summary>
        Public ReadOnly Property Values As ReadOnlyCollection(Of ValueBase)
        Public ReadOnly Property SourceItem As MeasurementItem
        Public ReadOnly Property OutputSensorType As SensorType
        ''' <summary>
        ''' The prefix the denominator is taken in by a ratio, or Nothing.
        ''' </summary>
        Public ReadOnly Property DenominatorPrefix As SIMetricPrefix

        ''' <summary>
        ''' The sensor of the result: the output sensor where one is given, else the source item's.
        ''' </summary>
        Public ReadOnly Property ResultSensorType As SensorType
            Get
                Return If(OutputSensorType, SourceItem.IdentifierTriple.SensorType)
            End Get
        End Property

    End Class

End Namespace
