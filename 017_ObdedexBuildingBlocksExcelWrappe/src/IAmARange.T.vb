''' <summary>
''' A range read and written as one value of type T, e.g. String for a single cell.
''' </summary>
Public Interface IAmARange(Of T)
    Inherits IAmARange

    Shadows Property Value As T
End Interface
