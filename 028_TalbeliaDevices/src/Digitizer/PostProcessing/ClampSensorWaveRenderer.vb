' Extracts one page of a two-dimensional sample buffer, from WaveStartIndex to WaveStopIndex
' inclusive, into a zero-based array. Each sample is multiplied by SignFactor and divided by 1000,
' and the result is smoothed with BoxFilter using the configured width.
Imports System.Threading.Tasks

Namespace Digitizer.PostProcessing
    Public Class ClampSensorWaveRenderer
        Implements BufferChannelWaveRenderer

        ''' <summary>
        ''' Read once from settings when the class first loads, and shared by all instances.
        ''' </summary>
        Private Shared ReadOnly FilterWidthSamples As Integer = My.Settings.WaveFilterWidthInSamples

        Public Property Buffer As Single(,)

        Public Property WaveStartIndex As Long

        Public Property WaveStopIndex As Long

        Public Property WaveLength As Long

        Public Property SignFactor As Double = 1

        Public Function Render(pageIndex As Integer) As Single() Implements BufferChannelWaveRenderer.Render
            ' WaveLength must be at least WaveStopIndex - WaveStartIndex + 1, or the parallel loop
            ' writes past the end of the array.
            Dim clampWave(CInt(_WaveLength - 1)) As Single

            Parallel.For(_WaveStartIndex, _WaveStopIndex + 1, Sub(waveIndex As Long)
                                                                  Dim clampWaveIndex As Long =
                                                                      waveIndex - _WaveStartIndex

                                                                  ' Example: a buffer value of -4000 with SignFactor
                                                                  ' -1 gives 4.
                                                                  clampWave(clampWaveIndex) =
                                                                    SignFactor * _Buffer(waveIndex, pageIndex) / 1000
                                                              End Sub)

            Return BoxFilter.Filter(clampWave, FilterWidthSamples)
        End Function

    End Class
End Namespace
