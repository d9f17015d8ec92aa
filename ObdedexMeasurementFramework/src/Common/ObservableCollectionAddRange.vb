Namespace Common
    ''' <summary>
    ''' An observable collection that takes many items at once and tells its listeners once
    ''' (a Reset) instead of once per item.
    ''' </summary>
    Public Class ObservableCollectionAddRange(Of T)
        Inherits ObservableCollection(Of T)
        Implements IDisposable

        ''' <summary>
        ''' Adds the items that are not in the collection yet and replaces equal ones in place.
        ''' </summary>
        Public Sub AddOrSetRange(newItems As IEnumerable(Of T))
            For Each newItem In newItems.ToList()
                Dim index = MyBase.Items.IndexOf(newItem)
                If index >= 0 Then
                    MyBase.Items(index) = newItem
                Else
                    MyBase.Items.Add(newItem)
                End If
            Next
            RaiseReset()
        End Sub

        ''' <summary>
        ''' Replaces the whole content by the items.
        ''' </summary>
        Public Sub ClearAndAdd(newItems As IEnumerable(Of T))
            Dim copy = newItems.ToList()
            MyBase.Items.Clear()
            For Each newItem In copy
                MyBase.Items.Add(newItem)
            Next
            RaiseReset()
        End Sub

        Private Sub RaiseReset()
            OnPropertyChanged(New PropertyChangedEventArgs(NameOf(Count)))
            OnPropertyChanged(New PropertyChangedEventArgs("Item[]"))
            OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
        End Sub

        ''' <summary>
        ''' Empties the collection; listeners are told.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Clear()
        End Sub
    End Class
End Namespace
