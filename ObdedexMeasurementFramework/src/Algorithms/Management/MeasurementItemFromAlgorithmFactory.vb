Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types

Namespace Algorithms.Management

    ''' <summary>
    ''' Joins an algorithm, the item type of its result and the factory of its inputs: for each
    ''' input set found in a measurement's items, the algorithm's result becomes a measurement item
    ''' of that item type, with the sensor and device of the inputs.
    ''' </summary>
    Public Class MeasurementItemFromAlgorithmFactory

        Public Sub New(algorithm As IAlgorithmBase, resultItemType As ItemType, inputFactory As IMakeInputs)
            Me.Algorithm = algorithm
            Me.ResultItemType = resultItemType
            Me.InputFactory = inputFactory
        End Sub

        Public ReadOnly Property Algorithm As IAlgorithmBase
        Public ReadOnly Property ResultItemType As ItemType
        Public ReadOnly Property InputFactory As IMakeInputs

        ''' <summary>
        ''' The result items this entry computes from the items; none where inputs or results are
        ''' missing.
        ''' </summary>
        Public Function CreateMeasurementItems(items As IEnumerable(Of MeasurementItem)) As IList(Of MeasurementItem)
            Dim results As New List(Of MeasurementItem)
            For Each inputs In InputFactory.MakeInputs(items)
                Dim result = Algorithm.Calculate(inputs)
                If result Is Nothing Then Continue For
                Dim source = inputs.SourceItem
                Dim triple As New MeasurementItemIdentifierTriple(ResultItemType, inputs.ResultSensorType, source.IdentifierTriple.DeviceType)
                results.Add(New MeasurementItem(result, source.MeasurementDevice, triple))
            Next
            Return results
        End Function

        ''' <summary>
        ''' Runs the entries in their order over the items. Each result joins the items the later
        ''' entries see (replacing an item of the same triple), so an entry can use what an earlier
        ''' one computed (e.g. the main signal interval). Returns the result items.
        ''' </summary>
        Public Shared Function CreateMeasurementItems(factories As IEnumerable(Of MeasurementItemFromAlgorithmFactory), items As IEnumerable(Of MeasurementItem)) As IList(Of MeasurementItem)
            Dim working = items.ToList()
            Dim results As New List(Of MeasurementItem)
            For Each factory In factories
                For Each result In factory.CreateMeasurementItems(working)
                    working.RemoveAll(Function(i) i.IdentifierTriple.Equals(result.IdentifierTriple))
                    working.Add(result)
                    results.RemoveAll(Function(i) i.IdentifierTriple.Equals(result.IdentifierTriple))
                    results.Add(result)
                Next
            Next
            Return results
        End Function

    End Class

End Namespace
