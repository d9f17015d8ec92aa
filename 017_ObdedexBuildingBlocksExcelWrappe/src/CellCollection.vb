''' <summary>
''' A list of object collections that serves as an ICellCollection; the narrowing conversion copies
''' each inner collection, as one element, into a new List(Of Object).
''' </summary>
Public Class CellCollection
    Inherits List(Of ICollection(Of Object))
    Implements ICellCollection

    Public Shared Narrowing Operator CType(ByVal collection As CellCollection) As List(Of Object)
        Return New List(Of Object)(CType(collection, IEnumerable(Of Object)))
    End Operator
End Class
