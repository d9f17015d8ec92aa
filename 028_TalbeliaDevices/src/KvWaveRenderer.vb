''' <summary>
''' wave renderer for KvStack sensor
''' </summary>
''' <remarks></remarks>
Public Class KvWaveRenderer
    Implements BufferChannelWaveRenderer

    ''' <summary>
    ''' Samples indexed by sample position and then page; Render reads the column given by
    ''' pageIndex.
    ''' </summary>
    Private _Buffer As Single(,)
    Private _WaveStartIndex As Long
    Private _WaveStopIndex As Long
    Private _WaveLength As Long
    Private _KVStartIndex As Long
    Private _KVStopIndex As Long
    Private Shared ReadOnly FilterWidthSamples As Integer = My.Settings.WaveFilterWidthInSamples

#Region "properties"
    Public Property Buffer() As Single(,)
        Get
            Return _Buffer
        End Get
        Set(ByVal value As Single(,))
            _Buffer = value
        End Set
    End Property

    Public Property WaveStartIndex() As Long
        Get
            Return _WaveStartIndex
        End Get
        Set(ByVal value As Long)
            _WaveStartIndex = value
        End Set
    End Property

    Public Property WaveStopIndex() As Long
        Get
            Return _WaveStopIndex
        End Get
        Set(ByVal value As Long)
            _WaveStopIndex = value
        End Set
    End Property

    Public Property WaveLength() As Long
        Get
            Return _WaveLength
        End Get
        Set(ByVal value As Long)
            _WaveLength = value
        End Set
    End Property

    Public Property KVStartIndex() As Long
        Get
            Return _KVStartIndex
        End Get
        Set(ByVal value As Long)
            _KVStartIndex = value

        End Set
    End Property


    Public Property KVStopIndex() As Long
        Get
            Return _KVStopIndex
        End Get
        Set(ByVal value As Long)
            _KVStopIndex = value

        End Set
    End Property

#End Region

    ''' <summary>
    ''' Returns WaveLength values covering samples WaveStartIndex through WaveStopIndex inclusive,
    ''' so WaveLength must be at least WaveStopIndex - WaveStartIndex + 1. Samples outside the
    ''' clamped kV window become 0. Samples inside it are scaled by 1000, and negative results
    ''' become NaN.
    ''' </summary>
    Public Function Render(ByVal pageIndex As Integer) As Single() Implements BufferChannelWaveRenderer.Render
        CheckKVRange()
        Dim ionChamberBuffer(_WaveLength - 1) As Single
        ' The upper bound of Parallel.For is exclusive, hence the + 1; each iteration writes only
        ' its own slot, so the iterations share no writes.
        Parallel.For(_WaveStartIndex, _WaveStopIndex + 1, Sub(waveIndex As Long)
                                                              Dim arr As Long = waveIndex - _WaveStartIndex
                                                              If waveIndex < KVStartIndex Or waveIndex > KVStopIndex Then
                                                                  ionChamberBuffer(arr) = 0.0F
                                                              Else
                                                                  ionChamberBuffer(arr) = CSng(_Buffer(waveIndex, pageIndex) * 1000.0R)
                                                                  If ionChamberBuffer(arr) < 0 Then
                                                                      ionChamberBuffer(arr) = Single.NaN
                                                                  End If
                                                              End If
                                                          End Sub)
        Return ionChamberBuffer
    End Function

    ''' <summary>
    ''' Clamps the kV window into the wave window and writes the result back to the properties. A
    ''' start at or beyond WaveStopIndex resets to WaveStartIndex. For example, wave 100 to 500 with
    ''' kV 600 to 700 becomes kV 100 to 500, and kV 50 to 300 becomes 100 to 300.
    ''' </summary>
    Private Sub CheckKVRange()
        If KVStartIndex < WaveStartIndex Then
            KVStartIndex = WaveStartIndex
        End If
        If KVStartIndex >= WaveStopIndex Then
            KVStartIndex = WaveStartIndex
        End If
        ' Order matters here: the stop is checked against the start as already adjusted above.
        If KVStopIndex < KVStartIndex Then
            KVStopIndex = KVStartIndex
        End If
        If KVStopIndex > WaveStopIndex Then
            KVStopIndex = WaveStopIndex
        End If
    End Sub

End Class
