Imports Obdedex.MeasurementFramework.Types

Namespace Measurement
    ''' <summary>
    ''' Keeps FilteredMeasurementItems up to date with the items of a source collection that pass
    ''' a filter, while the source or the filter list changes.
    ''' </summary>
    Public MustInherit Class ObservedMeasurementItemCollectionFilter(Of TFilter)
        Implements IDisposable

        Private ReadOnly _source As MeasurementItemCollection
        Private _filterSource As Object

        Protected Sub New(source As MeasurementItemCollection)
            _source = source
            AddHandler _source.CollectionChanged, AddressOf OnChanged
        End Sub

        Public ReadOnly Property FilteredMeasurementItems As New MeasurementItemCollection()

        ''' <summary>
        ''' Sets the filter list (items of TFilter; any other object counts as an empty list) and
        ''' returns the filtered items, which follow later changes.
        ''' </summary>
        Public Function FilterInclude(filter As Object) As MeasurementItemCollection
            Dim observed = TryCast(_filterSource, INotifyCollectionChanged)
            If observed IsNot Nothing Then RemoveHandler observed.CollectionChanged, AddressOf OnChanged
            observed = TryCast(filter, INotifyCollectionChanged)
            If observed IsNot Nothing Then AddHandler observed.CollectionChanged, AddressOf OnChanged
            _filterSource = filter
            Refresh()
            Return FilteredMeasurementItems
        End Function

        Protected MustOverride Function SelectItems(source As MeasurementItemCollection, filter As IList(Of TFilter)) As IEnumerable(Of MeasurementItem)

        Private Sub OnChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
            Refresh()
        End Sub

        Private Sub Refresh()
            Dim filter = If(TryCast(_filterSource, IEnumerable), New Object() {}).OfType(Of TFilter)().ToList()
            Dim selected = SelectItems(_source, filter).ToList()
            FilteredMeasurementItems.Clear()
            FilteredMeasurementItems.AddRange(selected)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            RemoveHandler _source.CollectionChanged, AddressOf OnChanged
            Dim observed = TryCast(_filterSource, INotifyCollectionChanged)
            If observed IsNot Nothing Then RemoveHandler observed.CollectionChanged, AddressOf OnChanged
            FilteredMeasurementItems.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Lets through the items whose item type, sensor or item type category is in the filter list.
    ''' </summary>
    Public Class ObservedMeasurementItemCollectionFilterIncludeAbstractType
        Inherits ObservedMeasurementItemCollectionFilter(Of AbstractType)

        Public Sub New(source As MeasurementItemCollection)
            MyBase.New(source)
        End Sub

        Protected Overrides Function SelectItems(source As MeasurementItemCollection, filter As IList(Of AbstractType)) As IEnumerable(Of MeasurementItem)
            Return source.Where(Function(i) filter.Contains(i.IdentifierTriple.ItemType) OrElse
                                    filter.Contains(i.IdentifierTriple.SensorType) OrElse
                                    (i.IdentifierTriple.ItemType IsNot Nothing AndAlso filter.Contains(i.IdentifierTriple.ItemType.Category)))
        End Function
    End Class

    ''' <summary>
    ''' Lets through the items whose triple is in the filter list, in the order of that list.
    ''' </summary>
    Public Class ObservedMeasurementItemCollectionFilterIncludeMeasurementItemIdentifierTriple
        Inherits ObservedMeasurementItemCollectionFilter(Of MeasurementItemIdentifierTriple)

        Public Sub New(source As MeasurementItemCollection)
            MyBase.New(source)
        End Sub

        Protected Overrides Function SelectItems(source As MeasurementItemCollection, filter As IList(Of MeasurementItemIdentifierTriple)) As IEnumerable(Of MeasurementItem)
            Return filter.Where(Function(t) source.Contains(t)).Select(Function(t) source(t))
        End Function
    End Class
End Namespace
