''' <summary>
''' Copies a two-dimensional byte table, element by element, into an existing destination that must
''' be at least as large in both dimensions.
''' </summary>
Public Class DigitizerCalibrationMerger
    Public Shared Sub Merge(source As Byte(,), destination As Byte(,))
        ' GetUpperBound returns the last index, so the inclusive loops over a 3×4 table cover rows
        ' 0–2 and columns 0–3.
        Dim width As Integer = source.GetUpperBound(0)
        Dim height As Integer = source.GetUpperBound(1)

        For row As Integer = 0 To width
            For column As Integer = 0 To height
                destination(row, column) = source(row, column)
            Next
        Next
    End Sub
End Class
