''' <summary>
''' Copies one page of the sample buffer, from WaveStartIndex through WaveStopIndex, into a new
''' array and divides each sample by 1000. Unlike the clamp renderer, it applies no sign and no
''' filter.
''' </summary>
Public Class DoseSensorWaveRenderer
    Implements BufferChannelWaveRenderer
    Private Shared ReadOnly FilterWidthSamples As Integer = My.Settings.WaveFilterWidthInSamples
    Public Property Buffer As Single(,)
    Public Property WaveStartIndex As Int64
    Public Property WaveStopIndex As Int64
    Public Property WaveLength As Int64

    Public Function Render(pageIndex As Integer) As Single() Implements BufferChannelWaveRenderer.Render
        Dim result(CInt(_WaveLength - 1)) As Single
        ' The +1 makes the exclusive upper bound include WaveStopIndex. WaveLength must equal stop
        ' minus start plus one, or the writes overrun the array or leave trailing zeros.
        Parallel.For(CLng(_WaveStartIndex), CLng(_WaveStopIndex + 1),
                     Sub(waveIndex As Int64)
                         Dim resultIndex As Int64 = waveIndex - _WaveStartIndex
                         result(CInt(resultIndex)) = CSng(_Buffer(CInt(waveIndex), pageIndex) / 1000.0)
                     End Sub)
        Return result
    End Function
End Class
