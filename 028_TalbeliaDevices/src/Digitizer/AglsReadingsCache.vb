' Keeps the last two readings in a two-slot ring, since ReDim(1) makes two elements. Once at least
' three readings have arrived, the final value skips the newest one.
Namespace Digitizer
Friend Class AglsReadingsCache
    Private ReadOnly _ringCache() As Double
    Private _ringIndex As Integer
    Private _readingsAddedCount As Integer

    Friend Sub New()
        ReDim _ringCache(1)
        Reset()
    End Sub

    Friend Sub AddReading(reading As Double)
        _ringCache(_ringIndex) = reading
        _ringIndex = (_ringIndex + 1) Mod _ringCache.Length
        _readingsAddedCount += 1
    End Sub

    Friend Sub Reset()
        Array.Clear(_ringCache, 0, _ringCache.Length)
        _ringIndex = 0
        _readingsAddedCount = 0
    End Sub

    Friend Function GetFinalReading() As Double
        Dim offsetToLastReading = 1
        If _readingsAddedCount >= 3 Then
            offsetToLastReading = 2
        End If
        ' After readings a, b, c the ring holds c, b with index 1, and offset 2 gives slot 1,
        ' which is b. After one reading, offset 1 returns it; with no readings the result is 0.
        Dim index = (_ringIndex + _ringCache.Length - offsetToLastReading) Mod _ringCache.Length
        Return _ringCache(index)
    End Function
End Class
End Namespace
