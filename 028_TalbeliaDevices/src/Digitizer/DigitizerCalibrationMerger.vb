' Copies every cell of a two-dimensional byte array into the matching cell of another array.
Namespace Digitizer

    Public Class DigitizerCalibrationMerger

        Public Shared Sub Merge(ByVal source(,) As Byte,
                         ByVal destination(,) As Byte)

            ' The bounds come from the source alone. The destination must be at least as large in
            ' both dimensions, or indexing throws, and any extra destination cells are left as
            ' they were.
            Dim maxX As Integer = source.GetUpperBound(0)
            Dim maxY As Integer = source.GetUpperBound(1)
            For ix As Integer = 0 To maxX
                For iy As Integer = 0 To maxY
                    destination(ix, iy) = source(ix, iy)
                Next
            Next

        End Sub

    End Class

End Namespace
