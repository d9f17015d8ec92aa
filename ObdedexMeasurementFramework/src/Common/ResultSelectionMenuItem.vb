Imports Obdedex.MeasurementFramework.Types

Namespace Common
    ''' <summary>
    ''' An entry of the menu that chooses which result a tile or column shows: the result's triple
    ''' and, for a group, the entries under it.
    ''' </summary>
    Public Class ResultSelectionMenuItem

        Public Sub New(identifier As MeasurementItemIdentifierTriple)
            Me.New(identifier, New ReadOnlyCollection(Of ResultSelectionMenuItem)(New List(Of ResultSelectionMenuItem)))
        End Sub

        Public Sub New(identifier As MeasurementItemIdentifierTriple, subItems As ReadOnlyCollection(Of ResultSelectionMenuItem))
            Me.Identifier = identifier
            Me.SubItems = subItems
        End Sub

        Public ReadOnly Property Identifier As MeasurementItemIdentifierTriple
        Public ReadOnly Property SubItems As ReadOnlyCollection(Of ResultSelectionMenuItem)

    End Class
End Namespace
