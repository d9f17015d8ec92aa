' Renders one page column of a two-dimensional sample buffer into a wave array that covers
' WaveStartIndex through WaveStopIndex. Each sample is scaled by 1000, and samples outside the KV
' window are zeroed. Render first clamps the KV window into the wave range, writing the clamped
' values back to the properties, then fills the array in parallel.
Namespace Digitizer.PostProcessing
    Public Class KvWaveRenderer
        Implements BufferChannelWaveRenderer

        Private Shared ReadOnly FilterWidthSamples As Integer = My.MySettings.Default.WaveFilterWidthInSamples

        Public Property Buffer As Single(,)
        Public Property WaveStartIndex As Long
        Public Property WaveStopIndex As Long
        Public Property WaveLength As Long
        Public Property KVStartIndex As Long
        Public Property KVStopIndex As Long


        Public Function Render(pageIndex As Integer) As Single() Implements BufferChannelWaveRenderer.Render
            CheckKVRange()
            ' The array is sized by WaveLength, but the loop writes WaveStopIndex - WaveStartIndex
            ' + 1 entries, so WaveLength must be at least that count.
            Dim arr(CInt(WaveLength - 1)) As Single

            ' The upper bound is exclusive, hence the +1 to include WaveStopIndex. Each iteration
            ' writes a distinct element, so no locking is needed.
            Parallel.For(WaveStartIndex, WaveStopIndex + 1, Sub(waveIndex As Long)
                                                                Dim arrayIndex = waveIndex - WaveStartIndex
                                                                If waveIndex < KVStartIndex Or waveIndex > KVStopIndex Then
                                                                    arr(CInt(arrayIndex)) = 0
                                                                Else
                                                                    arr(CInt(arrayIndex)) = CSng(Buffer(CInt(waveIndex), pageIndex) * 1000.0)
                                                                    ' A negative scaled sample is stored as NaN instead
                                                                    ' of a value.
                                                                    If arr(CInt(arrayIndex)) < 0 Then
                                                                        arr(CInt(arrayIndex)) = Single.NaN
                                                                    End If
                                                                End If
                                                            End Sub)

            Return arr
        End Function


        ''' <summary>
        ''' Example with a wave range of 10..50: KVStart 60 becomes 10, KVStop 5 then becomes 10,
        ''' and KVStop 70 becomes 50.
        ''' </summary>
        Private Sub CheckKVRange()
            If KVStartIndex < WaveStartIndex Then
                KVStartIndex = WaveStartIndex
            End If
            If KVStartIndex >= WaveStopIndex Then
                KVStartIndex = WaveStartIndex
            End If
            If KVStopIndex < KVStartIndex Then
                KVStopIndex = KVStartIndex
            End If
            If KVStopIndex > WaveStopIndex Then
                KVStopIndex = WaveStopIndex
            End If
        End Sub

    End Class
End Namespace
