Imports Obdedex.MeasurementFramework.Measurement

Namespace Session

    ''' <summary>
    ''' The measurements of a session. CollectionChanged repeats the changes of Items.
    ''' </summary>
    Public Class MeasurementCollection
        Implements IEnumerable(Of SingleMeasurement)

        Public Event CollectionChanged As EventHandler(Of NotifyCollectionChangedEventArgs)

        Public Sub New()
            Me.New(New SingleMeasurementObservableCollection())
        End Sub

        Private Sub New(items As SingleMeasurementObservableCollection)
            Me.Items = items
            AddHandler items.CollectionChanged, Sub(sender, e) RaiseEvent CollectionChanged(Me, e)
        End Sub

        Public ReadOnly Property Items As SingleMeasurementObservableCollection

        ''' <summary>
        ''' A new list of the same measurements (the measurements themselves are shared).
        ''' </summary>
        Public Function Clone() As MeasurementCollection
            Return New MeasurementCollection(New SingleMeasurementObservableCollection(Items))
        End Function

        Public Function GetEnumerator() As IEnumerator(Of SingleMeasurement) Implements IEnumerable(Of SingleMeasurement).GetEnumerator
            Return Items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

    End Class

End Namespace
