' Lowers a wave's sample rate to suit a bandwidth. It derives an integer decimation factor from
' the bandwidth and sample interval, passes every sample through a one-pole low-pass filter, and
' writes the average of the filtered values in each block of factor samples as one output sample.
' Filter fixes the order: compute the factor, then either decimate (alpha, output array, binning)
' or hand back the original wave. Subclasses can exclude samples from the averages through
' IsSampleInValidRange and can prepare that range by overriding DecimateWave. All working state is
' held in instance fields.
Namespace SignalProcessing
    Public Class WaveBandwidthFilter

        Sub New(originalWave As WaveSamples, bandwidthHertz As Integer)
            Me.OriginalWave = originalWave
            _bandwidthHertz = bandwidthHertz
        End Sub

        Dim _decimationFactor As Integer
        Dim _filterAlpha As Double
        Dim _wave As WaveSamples
        Dim _rawSampleValue As Single
        Dim _binIndex As Integer
        Dim _sampleCountInBin As Integer
        Dim _outIndex As Integer
        Dim _filterValue As Single
        Dim _binIntegral As Single
        Dim _orgWave() As Single
        Dim _maxSampleIndex As Integer

        Protected OriginalWave As WaveSamples
        Private ReadOnly _bandwidthHertz As Integer
        ''' <summary>
        ''' Anti alias filter of bandwidth limited output wave.
        ''' </summary>
        Public Function Filter() As WaveSamples
            CalculateDecimationFactor()
            If IsDecimationNecessary() Then
                DecimateWave()
            Else
                KeepOriginalWave()
            End If
            Return _wave
        End Function

        Private Sub CalculateDecimationFactor()
            ' Example: 1000 Hz with a 1e-5 s interval gives 1/(3.2188*1000*1e-5) ≈ 31.07, and CInt
            ' rounds that to 31.
            _decimationFactor = CInt(1 / (3.2188 * _bandwidthHertz * OriginalWave.SampleInterval))
            ' A bandwidth that is wide for the sample rate makes the quotient round to 0, so the
            ' factor is raised to 1 and no decimation happens.
            If _decimationFactor < 1 Then
                _decimationFactor = 1
            End If
        End Sub

        Private Function IsDecimationNecessary() As Boolean
            Return _decimationFactor > 1
        End Function

        Protected Overridable Sub DecimateWave()
            CalculateFilterAlpha()
            ReserveNewWave()
            BinSamples()
        End Sub

        Private Sub CalculateFilterAlpha()
            ' For factor 31, 0.34*31 = 10.54 and exp(-1/10.54) ≈ 0.9095, giving alpha ≈ 0.0905. A
            ' larger factor gives a smaller alpha and heavier smoothing.
            _filterAlpha = 1 - Math.Exp(-1 / (0.34 * _decimationFactor))
        End Sub

        Private Sub ReserveNewWave()
            ' This is ceiling division. For 100 samples and factor 31 it gives 99\31+1 = 4 bins:
            ' 0–30, 31–61, 62–92 and a partial bin 93–99.
            Dim newLength = (OriginalWave.Wave.Length - 1) \ _decimationFactor + 1
            _wave = New WaveSamples
            _wave.SampleInterval = _decimationFactor * OriginalWave.SampleInterval
            ReDim _wave.Wave(newLength - 1)
        End Sub

        Protected Sub BinSamples()
            _outIndex = -1
            _orgWave = OriginalWave.Wave
            _maxSampleIndex = _orgWave.Length - 1
            For i As Integer = 0 To _maxSampleIndex
                _rawSampleValue = _orgWave(i)
                ' NaN is replaced by 0 so it cannot spread through the running filter value into
                ' every later output.
                If [Single].IsNaN(_rawSampleValue) Then
                    _rawSampleValue = 0
                End If

                _binIndex = i Mod _decimationFactor
                If _binIndex = 0 Then
                    _sampleCountInBin = 1
                    ' The filter is seeded with the first raw value so the output does not ramp up
                    ' from zero.
                    If i = 0 Then
                        _filterValue = _rawSampleValue
                        _outIndex = 0
                    Else
                        _filterValue -= (_filterValue - _rawSampleValue) * _filterAlpha
                        _outIndex += 1
                    End If

                    ' The count starts at 1 whether or not this first sample is in range; an
                    ' out-of-range first sample only contributes 0 to the integral.
                    If IsSampleInValidRange(i) Then
                        _binIntegral = _filterValue
                    Else
                        _binIntegral = 0
                    End If
                Else
                    _filterValue -= (_filterValue - _rawSampleValue) * _filterAlpha
                    If IsSampleInValidRange(i) Then
                        _sampleCountInBin += 1
                        _binIntegral += _filterValue
                    End If
                End If

                ' The bin is also closed at the last sample, so a partial final bin is still
                ' written. In the 100-sample example, i = 99 has bin index 6 and fills output
                ' index 3.
                If _binIndex = _decimationFactor - 1 Or i = _maxSampleIndex Then
                    Dim outValue = _binIntegral / _sampleCountInBin
                    _wave.Wave(_outIndex) = outValue
                End If
            Next

        End Sub

        Protected Overridable Function IsSampleInValidRange(sampleIndex As Integer) As Boolean
            Return True
        End Function

        Private Sub KeepOriginalWave()
            ' Returns the same instance, not a copy, when the factor is 1.
            _wave = OriginalWave
        End Sub
    End Class
End Namespace
