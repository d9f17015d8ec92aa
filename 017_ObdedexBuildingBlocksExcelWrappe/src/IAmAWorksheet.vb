''' <summary>
''' Describes a named worksheet that can be activated, checked for protection and asked for its row
''' and column capacity. Its ranges can be requested with string or CellAddress endpoints, typed or
''' untyped.
''' </summary>
Public Interface IAmAWorksheet
    Inherits IAmANamedElement

    Sub Activate()
    Function IsProtected() As Boolean
    Function GetColumnCapacity() As Integer
    Function GetRowCapacity() As Integer
    Function GetRange(Of T)(startCell As String, endCell As String) As IAmARange(Of T)
    Function GetRange(Of T)(startCell As CellAddress) As IAmARange(Of T)
    Function GetRange(startCell As String, endCell As String) As IAmARange
    Function GetRange(startCell As CellAddress, endCell As CellAddress) As IAmARange
End Interface
