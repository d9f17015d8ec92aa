Imports Obdedex.MeasurementFramework.Formats.Rendering

Namespace Formats

    ''' <summary>
    ''' The things drawn in a wave graph; callers lock SyncRoot while they change or walk it.
    ''' </summary>
    Public Class ObservableCollectionOfGraphRenderable
        Inherits ObservableCollection(Of IGraphRenderable)

        Public ReadOnly Property SyncRoot As Object
            Get
                Return DirectCast(Me, ICollection).SyncRoot
            End Get
        End Property

        Public Sub AddRange(items As IEnumerable(Of IGraphRenderable))
            For Each renderable In items
                Add(renderable)
            Next
        End Sub

    End Class

End Namespace
