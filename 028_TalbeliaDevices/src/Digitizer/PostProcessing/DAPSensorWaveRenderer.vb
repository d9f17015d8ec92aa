' Renders one channel of a shared two-dimensional sample buffer into a one-dimensional waveform,
' dividing each sample by 60.
Imports System.Threading.Tasks

Namespace Digitizer.PostProcessing
  Public Class DAPSensorWaveRenderer
    Implements BufferChannelWaveRenderer


    Private ReadOnly _WaveBuffer As Single(,)
    Private ReadOnly _WaveStartIndex As Long
    Private ReadOnly _WaveStopIndex As Long
    Private ReadOnly _WaveLength As Long


    Public Sub New(waveBuffer As Single(,), waveStartIndex As Long, waveStopIndex As Long, waveLength As Long)
      _WaveBuffer = waveBuffer
      _WaveStartIndex = waveStartIndex
      _WaveStopIndex = waveStopIndex
      _WaveLength = waveLength
    End Sub

    Public Function Render(pageIndex As Integer) As Single() Implements BufferChannelWaveRenderer.Render
      Dim waveForGraph As Single() = New Single(_WaveLength - 1) {}
      Dim localPageIndex As Integer = pageIndex

      ' The upper bound of Parallel.For is exclusive, so the +1 includes the stop index. For start
      ' 100, stop 104 and length 5, slots 0 to 4 receive buffer rows 100 to 104. Each iteration
      ' writes its own slot, and a span longer than the wave length would overrun the array.
      Parallel.For(_WaveStartIndex, _WaveStopIndex + 1, Sub(waveIndex As Long)
                                                          Dim waveForGraphIndex As Long = waveIndex - _WaveStartIndex
                                                          waveForGraph(waveForGraphIndex) = _WaveBuffer(waveIndex, localPageIndex) / 60
                                                        End Sub)
      Return waveForGraph
    End Function

  End Class
End Namespace
