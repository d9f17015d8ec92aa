Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Xunit

''' <summary>
''' Equality ignores significant digits but needs the same value class, the same data and the same
''' unit. Each test that follows changes one of these three things.
''' </summary>
Public Class ValuesTests

    <Fact>
    Public Sub ValuesCompareByClassDataAndUnit()
        Dim dose = New ValueOfDouble(0.25, 4, StandardUnits.Gray)

        ' The precision differs (4 against 3), yet the values are equal.
        Assert.True(dose.IsEqual(New ValueOfDouble(0.25, 3, StandardUnits.Gray)))
        Assert.False(dose.IsEqual(New ValueOfDouble(0.25, 4, StandardUnits.Second)))
        Assert.False(dose.IsEqual(New ValueOfDouble(0.5, 4, StandardUnits.Gray)))
        ' The number is 1 in both values, but a ValueOfInteger never equals a ValueOfDouble.
        Assert.False(New ValueOfInteger(1).IsEqual(New ValueOfDouble(1, 4, StandardUnits.Empty)))
        ' These are two separate MeasurementId objects built from the same Guid, so the comparison
        ' goes by content and not by reference.
        Assert.True(New ValueOfMeasurementId(New MeasurementId(Guid.Empty)).IsEqual(New ValueOfMeasurementId(New MeasurementId(Guid.Empty))))
    End Sub

    <Fact>
    Public Sub UntypedSetDataConvertsToTheValueType()
        Dim value As ValueBase = New ValueOfDouble(4, StandardUnits.Volt)
        ' An Integer passed through the untyped base call becomes the Double 3.0. The significant
        ' digits and the unit set in the constructor stay as they were.
        value.SetData(3)
        Dim typed = DirectCast(value, ValueOfDouble)

        Assert.Equal(3.0, typed.Data)
        Assert.Equal(4, typed.SignificantDigits)
        Assert.Same(StandardUnits.Volt, DirectCast(value, IHaveAUnit).Unit)

        Dim flag As ValueBase = New ValueOfBoolean()
        ' The untyped call parses the string into the Boolean the value holds.
        flag.SetData("True")
        Assert.Equal(True, flag.Data)
    End Sub

    <Fact>
    Public Sub BandwidthFilteringAlwaysStartsFromTheOriginalWave()
        Dim original = New WaveData(New Single() {0, 0, 1, 1}, -0.001, 0.0001)
        Dim wave = New ValueOfWave(original, 5, StandardUnits.Gray)
        ' A new wave starts with an identity wrapper around its own data.
        Assert.IsType(Of IdentityWave)(wave.AlteredWave)

        Dim filtered = New BandwidthFilteredWave(wave.Data)
        wave.AlteredWave = filtered
        ' Each filtering halves the samples it reads and doubles the interval.
        Dim halve As Action(Of BandwidthFilteredWave) =
            Sub(w) w.SetValues(w.OriginalWaveData.Wave.Select(Function(s) s / 2).ToArray(), w.OriginalWaveData.SampleInterval * 2, 100)
        ' Halve reads from OriginalWaveData every time, so two calls still give one halving. The
        ' wave {0,0,1,1} becomes {0,0,0.5,0.5} and the interval 0.0001 becomes 0.0002, not 0.0004.
        filtered.FilterWave(halve)
        filtered.FilterWave(halve)

        Assert.Equal(New Single() {0, 0, 0.5, 0.5}, wave.AlteredWave.Wave)
        Assert.Equal(0.0002, wave.AlteredWave.SampleInterval, 12)
        ' The start time comes from the original even though SetValues is never given one.
        Assert.Equal(-0.001, wave.AlteredWave.StartTime, 12)
        Assert.Same(original, filtered.OriginalWaveData)

        ' New data replaces the altered wave by the data itself.
        wave.SetData(New WaveData(New Single() {2}, 0, 0.0001))
        Assert.IsType(Of IdentityWave)(wave.AlteredWave)
        Assert.Equal(New Single() {2}, wave.AlteredWave.Wave)
    End Sub

End Class
