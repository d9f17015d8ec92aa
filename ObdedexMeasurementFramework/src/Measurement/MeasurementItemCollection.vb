Imports Obdedex.MeasurementFramework.Types

Namespace Measurement
    ''' <summary>
    ''' The items of a measurement, in order. Lookups go by triple (the first item with it), by
    ''' item type and by item type and sensor. Changes raise CollectionChanged.
    ''' </summary>
    Public Class MeasurementItemCollection
        Implements IEnumerable(Of MeasurementItem), INotifyCollectionChanged, INotifyPropertyChanged, IDisposable

        Private ReadOnly _items As New List(Of MeasurementItem)

        Public Event CollectionChanged As NotifyCollectionChangedEventHandler Implements INotifyCollectionChanged.CollectionChanged
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        ''' <summary>
        ''' The first item with this triple. Throws KeyNotFoundException when there is none: ask Contains
        ''' first.
        ''' </summary>
        Default Public ReadOnly Property Item(identifierTriple As MeasurementItemIdentifierTriple) As MeasurementItem
            Get
                Dim index = IndexOf(identifierTriple)
                If index < 0 Then
                    Throw New KeyNotFoundException($"No measurement item {identifierTriple}")
                End If
                Return _items(index)
            End Get
        End Property

        ''' <summary>
        ''' All items of this item type, whatever their sensor.
        ''' </summary>
        Default Public ReadOnly Property Item(itemType As ItemType) As IEnumerable(Of MeasurementItem)
            Get
                Return Items(itemType)
            End Get
        End Property

        Public Function Items() As IEnumerable(Of MeasurementItem)
            Return _items.ToList()
        End Function

        ''' <summary>
        ''' The items whose item type belongs to the category, in item order.
        ''' </summary>
        Public Function Items(category As ItemTypeCategory) As ReadOnlyCollection(Of MeasurementItem)
            Return New ReadOnlyCollection(Of MeasurementItem)(_items.Where(Function(i) i.IdentifierTriple.ItemType.Category.Equals(category)).ToList())
        End Function

        ''' <summary>
        ''' The items of the sensor, in item order.
        ''' </summary>
        Public Function Items(sensorType As SensorType) As ReadOnlyCollection(Of MeasurementItem)
            Return New ReadOnlyCollection(Of MeasurementItem)(_items.Where(Function(i) i.IdentifierTriple.SensorType.Equals(sensorType)).ToList())
        End Function

        Public Function Items(itemType As ItemType) As IEnumerable(Of MeasurementItem)
            Return _items.Where(Function(i) i.IdentifierTriple.ItemType.Equals(itemType)).ToList()
        End Function

        Public Function Items(itemType As ItemType, sensorType As SensorType) As IEnumerable(Of MeasurementItem)
            Return _items.Where(Function(i) i.IdentifierTriple.ItemType.Equals(itemType) AndAlso
                                    i.IdentifierTriple.SensorType.Equals(sensorType)).ToList()
        End Function

        ''' <summary>
        ''' Whether an item of the item type holds a value whose data is a T.
        ''' </summary>
        Public Function Contains(Of T)(itemType As ItemType) As Boolean
            Return _items.Any(Function(i) i.IdentifierTriple.ItemType.Equals(itemType) AndAlso TypeOf i.Result Is Values.ValueBase(Of T))
        End Function

        ''' <summary>
        ''' The distinct item types of the items, in item order.
        ''' </summary>
        Public ReadOnly Property ItemTypes As IEnumerable(Of ItemType)
            Get
                Return _items.Select(Function(i) i.IdentifierTriple.ItemType).Distinct().ToList()
            End Get
        End Property

        ''' <summary>
        ''' The distinct sensors of the items, in item order.
        ''' </summary>
        Public ReadOnly Property SensorTypes As IEnumerable(Of SensorType)
            Get
                Return _items.Select(Function(i) i.IdentifierTriple.SensorType).Distinct().ToList()
            End Get
        End Property

        Public Function Contains(identifierTriple As MeasurementItemIdentifierTriple) As Boolean
            Return IndexOf(identifierTriple) >= 0
        End Function

        Public Function Contains(itemType As ItemType) As Boolean
            Return _items.Any(Function(i) i.IdentifierTriple.ItemType.Equals(itemType))
        End Function

        Public Function Contains(item As MeasurementItem) As Boolean
            Return _items.Contains(item)
        End Function

        Public Function IndexOf(identifierTriple As MeasurementItemIdentifierTriple) As Integer
            Return _items.FindIndex(Function(i) i.IdentifierTriple.Equals(identifierTriple))
        End Function

        Public Sub Add(item As MeasurementItem)
            Insert(_items.Count, item)
        End Sub

        Public Sub Insert(index As Integer, item As MeasurementItem)
            index = Math.Max(0, Math.Min(index, _items.Count))
            _items.Insert(index, item)
            OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, item, index))
        End Sub

        Public Function Remove(item As MeasurementItem) As Boolean
            Dim index = _items.IndexOf(item)
            If index < 0 Then
                index = IndexOf(item.IdentifierTriple)
            End If
            If index < 0 Then Return False
            RemoveAt(index)
            Return True
        End Function

        Public Function Remove(identifierTriple As MeasurementItemIdentifierTriple) As Boolean
            Dim index = IndexOf(identifierTriple)
            If index < 0 Then Return False
            RemoveAt(index)
            Return True
        End Function

        Private Sub RemoveAt(index As Integer)
            Dim removed = _items(index)
            _items.RemoveAt(index)
            OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, removed, index))
        End Sub

        Private Sub Replace(index As Integer, item As MeasurementItem)
            Dim old = _items(index)
            _items(index) = item
            OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Replace, item, old, index))
        End Sub

        Public Sub AddRange(items As IEnumerable(Of MeasurementItem))
            For Each i In items.ToList()
                Add(i)
            Next
        End Sub

        ''' <summary>
        ''' Adds each item, replacing in its place the item of the same triple where there is one.
        ''' </summary>
        Public Sub AddOrSetRange(items As IEnumerable(Of MeasurementItem))
            For Each i In items.ToList()
                Dim index = IndexOf(i.IdentifierTriple)
                If index >= 0 Then
                    Replace(index, i)
                Else
                    Add(i)
                End If
            Next
        End Sub

        Public Sub Clear()
            _items.Clear()
            OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
        End Sub

        ''' <summary>
        ''' Removes every item but the measurement id, so the measurement keeps its identity.
        ''' </summary>
        Public Sub ClearAllExceptId()
            _items.RemoveAll(Function(i) Not i.IdentifierTriple.ItemType.Equals(StandardItemTypes.MeasurementId))
            OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
        End Sub

        Protected Overridable Sub OnCollectionChanged(e As NotifyCollectionChangedEventArgs)
            RaiseEvent CollectionChanged(Me, e)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(Count)))
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Item[]"))
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of MeasurementItem) Implements IEnumerable(Of MeasurementItem).GetEnumerator
            Return _items.ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        ''' <summary>
        ''' Drops the items and the listeners.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            _items.Clear()
            CollectionChangedEvent = Nothing
            PropertyChangedEvent = Nothing
        End Sub
    End Class
End Namespace
