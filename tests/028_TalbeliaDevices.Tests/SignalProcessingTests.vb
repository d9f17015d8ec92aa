Imports Talbelia.Devices.SignalProcessing

Public Class SignalProcessingTests

    Private Const SampleInterval As Double = 0.00001

    ''' <summary>
    ''' 1000 Hz at 10 µs sampling decimates by 31: an alternating ±1 noise around 5 comes out close
    ''' to 5 in every bin, and a flat wave stays exactly flat.
    ''' </summary>
    <Fact>
    Public Sub BandwidthFilterSmoothsNoiseAndKeepsAFlatWave()
        Dim noisy = Enumerable.Range(0, 620).Select(Function(i) If(i Mod 2 = 0, 6.0F, 4.0F)).ToArray()
        Dim flat = Enumerable.Repeat(5.0F, 620).ToArray()

        Dim smoothed = New WaveBandwidthFilter(New WaveSamples() With {.Wave = noisy, .SampleInterval = SampleInterval}, 1000).Filter()
        Dim kept = New WaveBandwidthFilter(New WaveSamples() With {.Wave = flat, .SampleInterval = SampleInterval}, 1000).Filter()

        Assert.Equal(20, smoothed.Wave.Length)
        Assert.Equal(31 * SampleInterval, smoothed.SampleInterval, 12)
        Assert.All(smoothed.Wave.Skip(1), Sub(v) Assert.InRange(v, 4.8F, 5.2F))
        Assert.All(kept.Wave, Sub(v) Assert.Equal(5.0F, v))
    End Sub

    <Fact>
    Public Sub BandwidthAboveTheSampleRateKeepsTheWaveAsItIs()
        Dim original As New WaveSamples() With {.Wave = {1.0F, 9.0F, 1.0F}, .SampleInterval = SampleInterval}

        Assert.Same(original, New WaveBandwidthFilter(original, 100000).Filter())
    End Sub

End Class
