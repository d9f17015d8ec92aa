''' <summary>
''' Copies one page of the sample buffer, from WaveStartIndex through WaveStopIndex, into a new
''' array. Each sample is scaled by SignFactor and divided by 1000, then the array is smoothed by a
''' box filter whose width comes from application settings.
''' </summary>
Public Class ClampSensorWaveRenderer
    Implements BufferChannelWaveRenderer
    Private Shared ReadOnly FilterWidthSamples As Integer = My.Settings.WaveFilterWidthInSamples
    Public Property Buffer As Single(,)
    Public Property WaveStartIndex As Int64
    Public Property WaveStopIndex As Int64
    Public Property WaveLength As Int64
    Public Property SignFactor As Double = 1.0

    Public Function Render(pageIndex As Integer) As Single() Implements BufferChannelWaveRenderer.Render
        Dim result(CInt(_WaveLength - 1)) As Single
        ' The upper bound of Parallel.For is exclusive, so the +1 includes WaveStopIndex. Each
        ' iteration writes its own slot. WaveLength must equal stop minus start plus one.
        Parallel.For(CLng(_WaveStartIndex), CLng(_WaveStopIndex + 1),
                     Sub(waveIndex As Int64)
                         Dim resultIndex As Int64 = waveIndex - _WaveStartIndex
                         result(CInt(resultIndex)) = CSng((SignFactor * _Buffer(CInt(waveIndex), pageIndex)) / 1000.0)
                     End Sub)
        Dim filtered As Single() = BoxFilter.Filter(result, FilterWidthSamples)
        Return filtered
    End Function
End Class
