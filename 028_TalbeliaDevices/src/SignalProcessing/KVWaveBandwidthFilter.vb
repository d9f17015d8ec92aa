' Restricts the base anti-alias decimation to the span between the first and last strictly
' positive samples, so samples outside that span are left out of each bin's average. The span is
' found just before decimation runs. The forward and backward scans run in parallel, and each one
' writes its own index field.
Imports System.Threading.Tasks

Namespace SignalProcessing
    Public Class KVWaveBandwidthFilter
        Inherits WaveBandwidthFilter

        Sub New(originalWave As WaveSamples, bandwidthHertz As Integer)
            MyBase.New(originalWave, bandwidthHertz)
        End Sub

        ''' <summary>
        ''' When no sample is positive, neither scan assigns, so both indices keep their earlier
        ''' value (0 on a new instance) and only sample 0 counts as in range.
        ''' </summary>
        Dim _validRangeStartIndex As Integer
        Dim _validRangeStopIndex As Integer
        Dim _wave() As Single
        Dim _maxSampleIndex As Integer

        Protected Overrides Sub DecimateWave()
            FindValidKVRange()
            MyBase.DecimateWave()
        End Sub

        Private Sub FindValidKVRange()
            _wave = OriginalWave.Wave
            _maxSampleIndex = _wave.Length - 1
            ' Both scans only read _wave and _maxSampleIndex and write different fields.
            ' Parallel.Invoke returns after both finish, which is before MyBase.DecimateWave reads
            ' the range.
            Parallel.Invoke(Sub() FindValidRangeStartIndex(), Sub() FindValidRangeStopIndex())
        End Sub

        Private Sub FindValidRangeStartIndex()
            For i As Integer = 0 To _maxSampleIndex

                ' NaN compares false here, so a NaN sample never marks either end of the span.
                If _wave(i) > 0 Then
                    _validRangeStartIndex = i
                    Exit For
                End If

            Next

        End Sub

        Private Sub FindValidRangeStopIndex()
            For i As Integer = _maxSampleIndex To 0 Step -1

                If _wave(i) > 0 Then
                    _validRangeStopIndex = i
                    Exit For
                End If

            Next

        End Sub

        Protected Overrides Function IsSampleInValidRange(sampleIndex As Integer) As Boolean
            Return (sampleIndex >= _validRangeStartIndex) AndAlso (sampleIndex <= _validRangeStopIndex)
        End Function

    End Class
End Namespace
