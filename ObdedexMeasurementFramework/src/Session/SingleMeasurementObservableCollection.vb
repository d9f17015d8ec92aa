Imports Obdedex.MeasurementFramework.Measurement

Namespace Session

    ''' <summary>
    ''' The measurements of a session in order. Every change renumbers the measurements' Index
    ''' before listeners hear of it. Measurements removed with RemoveWithUndoOption can be put back
    ''' at their place, the last removed first.
    ''' </summary>
    Public Class SingleMeasurementObservableCollection
        Inherits ObservableCollection(Of SingleMeasurement)

        Private ReadOnly _removed As New Stack(Of Tuple(Of Integer, SingleMeasurement))

        Public Sub New()
        End Sub

        Public Sub New(measurements As IEnumerable(Of SingleMeasurement))
            MyBase.New(measurements)
            Renumber()
        End Sub

        Protected Overrides Sub OnCollectionChanged(e As NotifyCollectionChangedEventArgs)
            Renumber()
            MyBase.OnCollectionChanged(e)
        End Sub

        Private Sub Renumber()
            For i = 0 To Count - 1
                Me(i).Index = i
            Next
        End Sub

        Public Sub RemoveWithUndoOption(measurement As SingleMeasurement)
            Dim index = IndexOf(measurement)
            If index < 0 Then Return
            _removed.Push(Tuple.Create(index, measurement))
            RemoveAt(index)
        End Sub

        Public Function CanUndoRemove() As Boolean
            Return _removed.Count > 0
        End Function

        ''' <summary>
        ''' Puts the last removed measurement back at its place and returns it; Nothing when there
        ''' is none.
        ''' </summary>
        Public Function UndoRemove() As SingleMeasurement
            If _removed.Count = 0 Then Return Nothing
            Dim entry = _removed.Pop()
            Insert(Math.Min(entry.Item1, Count), entry.Item2)
            Return entry.Item2
        End Function

    End Class

End Namespace
