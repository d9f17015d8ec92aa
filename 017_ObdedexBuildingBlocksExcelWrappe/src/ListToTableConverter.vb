''' <summary>
''' Copies the first rows and columns of a row-based cell collection into a zero-based
''' two-dimensional object array, reading row by row through cells(rowIndex) and each row by index.
''' </summary>
Public NotInheritable Class ListToTableConverter

    Private Sub New()
    End Sub

    Public Shared Function Convert(cells As ICellCollection, maxRowCount As Integer, maxColumnCount As Integer) As Object(,)
        If cells Is Nothing Then
            Throw New ArgumentNullException("cells")
        End If

        If maxRowCount > cells.Count Then
            Throw New ArgumentOutOfRangeException("maxRowCount", maxRowCount, "Invalid max row count")
        End If

        ' VB array bounds are upper indexes, so 3 rows by 2 columns declares table(2, 1). Each
        ' copied row must hold at least maxColumnCount items.
        Dim table(maxRowCount - 1, maxColumnCount - 1) As Object
        For rowIndex As Integer = 0 To maxRowCount - 1
            CopyRow(cells(rowIndex), table, rowIndex, maxColumnCount)
        Next

        Return table
    End Function

    Private Shared Sub CopyRow(row As IEnumerable(Of Object), array As Object(,), rowIndex As Integer, maxColumnCount As Integer)
        For columnIndex As Integer = 0 To maxColumnCount - 1
            array(rowIndex, columnIndex) = row(columnIndex)
        Next
    End Sub
End Class
