' Extracts one page of a two-dimensional sample buffer, from WaveStartIndex to WaveStopIndex
' inclusive, into a zero-based array divided by ScaleFactor. Unlike the clamp renderer, no
' smoothing is applied. Derived classes change the scaling by overriding ScaleFactor.
Imports System.Threading.Tasks

Namespace Digitizer.PostProcessing
    Public Class DoseSensorWaveRenderer
        Implements BufferChannelWaveRenderer

        Private Shared ReadOnly FilterWidthSamples As Integer = My.Settings.WaveFilterWidthInSamples

        Public Property Buffer As Single(,)

        ''' <summary>
        ''' included in the wave
        ''' </summary>
        Public Property WaveStartIndex As Long

        ''' <summary>
        ''' included in the wave
        ''' </summary>
        Public Property WaveStopIndex As Long

        Public Property WaveLength As Long

        ''' <summary>
        ''' The buffer values are divided by this factor.
        ''' </summary>
        Protected Overridable ReadOnly Property ScaleFactor As Double = 1000

        Public Function Render(pageIndex As Integer) As Single() Implements BufferChannelWaveRenderer.Render
            ' WaveLength must be at least WaveStopIndex - WaveStartIndex + 1, or the loop indexes
            ' past the array.
            Dim doseWave(CInt(_WaveLength - 1)) As Single

            ' Each iteration writes only its own element, so the iterations don't depend on each
            ' other.
            Parallel.For(_WaveStartIndex, _WaveStopIndex + 1, Sub(waveIndex As Long)
                                                                  Dim doseWaveIndex As Long =
                                                                      waveIndex - _WaveStartIndex

                                                                  doseWave(doseWaveIndex) =
                                                                    _Buffer(waveIndex, pageIndex) / ScaleFactor
                                                              End Sub)

            Return doseWave
        End Function

    End Class
End Namespace
