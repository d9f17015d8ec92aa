''' <summary>
''' Rows of cell values, one collection per row, as the exporters write them.
''' </summary>
Public Interface ICellCollection
    Inherits IReadOnlyList(Of ICollection(Of Object))
End Interface
