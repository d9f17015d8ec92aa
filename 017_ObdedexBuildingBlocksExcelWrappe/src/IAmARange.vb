''' <summary>
''' A block of cells; Value is the block's table, row by row.
''' </summary>
Public Interface IAmARange
    Property Value As Object(,)
End Interface
