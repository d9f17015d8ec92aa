''' <summary>
''' Pairs a worksheet with a cell address; Empty gives a placeholder with a Nothing worksheet and
''' address (1, 1), so callers of Empty must handle the missing worksheet.
''' </summary>
Public Class CellAddressComplete

    Public ReadOnly Property CellAddress As CellAddress
    Public ReadOnly Property Worksheet As IAmAWorksheet

    Public Sub New(ByVal worksheet As IAmAWorksheet, ByVal cellAddress As CellAddress)
        Me.CellAddress = cellAddress
        Me.Worksheet = worksheet
    End Sub

    Public Shared Function Empty() As CellAddressComplete
        Return New CellAddressComplete(Nothing, New CellAddress(1, 1))
    End Function
End Class
