''' <summary>
''' Writes a collection of cell rows into a worksheet as two-dimensional array assignments, so each
''' block is written by one Value call. The table width is the longest row, and string values that
''' Excel would read as formulas are prefixed with an apostrophe first.
''' </summary>
Friend MustInherit Class ExporterBase
    ''' <summary>
    ''' A leading "=", "@", "+" or "-" would make Excel treat the text as a formula. A leading apostrophe
    ''' makes Excel store it as text, and the apostrophe is not displayed.
    ''' </summary>
    Private Shared ReadOnly EvilChars() As String = {"=", "@", "+", "-"}
    Protected Shared Sub InsertByRangeAssignment(cells As CellCollection, worksheet As IAmAWorksheet)
        InsertByRangeAssignment(New CellAddress(1, 1), cells, worksheet)
    End Sub

    ''' <summary>
    ''' An empty collection writes nothing. Blocks hold up to 100000 rows and 100000 columns, so
    ''' 250000 rows go in three assignments starting 0, 100000 and 200000 rows below startCell.
    ''' </summary>
    Protected Shared Sub InsertByRangeAssignment(startCell As CellAddress, cells As ICellCollection, worksheet As IAmAWorksheet)
        If cells.Count = 0 Then
            Exit Sub
        End If

        Dim columns = FindMaxColumnCount(cells)
        Dim rows As Integer = cells.Count

        Dim data As Object(,) = ListToTableConverter.Convert(cells, rows, columns)

        CleanEvilCharacters(data)

        Dim xStep = 100000
        Dim yStep = 100000
        For y = 0 To rows - 1 Step yStep
            Dim lastY = Math.Min(y + yStep - 1, rows - 1)
            For x = 0 To columns - 1 Step xStep
                Dim lastX = Math.Min(x + xStep - 1, columns - 1)
                Dim segment = New Object(lastY - y, lastX - x) {}

                For yLocal = y To lastY
                    For xLocal = x To lastX
                        segment(yLocal - y, xLocal - x) = data(yLocal, xLocal)
                    Next
                Next

                Dim startSegmentCell = New CellAddress(startCell.Item1 + x, startCell.Item2 + y)
                Dim endSegmentCell = New CellAddress(startCell.Item1 + lastX, startCell.Item2 + lastY)

                Dim segmentRange = worksheet.GetRange(startSegmentCell, endSegmentCell)
                segmentRange.Value = segment
            Next
        Next
    End Sub

    ''' <summary>
    ''' Only string values are changed: the text "-5" becomes "'-5", while the number -5 stays
    ''' numeric.
    ''' </summary>
    Private Shared Sub CleanEvilCharacters(cellContent As Object(,))
        For row = 0 To cellContent.GetLength(0) - 1
            For column = 0 To cellContent.GetLength(1) - 1
                Dim content = TryCast(cellContent(row, column), String)
                If content IsNot Nothing AndAlso content.Count > 0 AndAlso EvilChars.Contains(CStr(content.First())) Then
                    content = "'" & content
                    cellContent(row, column) = content
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns 0 for an empty collection, which callers must handle before sizing a table.
    ''' </summary>
    Protected Shared Function FindMaxColumnCount(cells As ICellCollection) As Integer
        Dim maxFoundColumnCount = 0

        For Each row In cells
            If row.Count > maxFoundColumnCount Then
                maxFoundColumnCount = row.Count
            End If
        Next

        Return maxFoundColumnCount
    End Function
End Class
