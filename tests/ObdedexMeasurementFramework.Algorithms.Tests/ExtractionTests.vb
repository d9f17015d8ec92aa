Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Xunit

Public Class ExtractionTests

    <Fact>
    Public Sub VirtualMeasurementBetweenTwoTimesHoldsTheItemsItsConfigurationLists()
        ' The window 0.4 s to 0.7 s holds the second of two 100 ms pulses at 2 Gy/s: 0.2 Gy.
        Dim copied = NewItemType()
        Dim notCopied = NewItemType()
        ' Both pulses lie on one 1 ms wave, at samples 100–199 and 500–599, which is 0.1–0.2 s and
        ' 0.5–0.6 s.
        Dim source As New SingleMeasurement()
        source.MeasurementItemCollection.AddRange({WaveItem(Samples(1000, 2.0, Function(i) (i >= 100 AndAlso i < 200) OrElse (i >= 500 AndAlso i < 600)), 0.001),
                                                   Item(copied, New ValueOfString("kept")),
                                                   Item(notCopied, New ValueOfString("dropped"))})

        ' The region from 0.4 s to 0.7 s keeps only the second pulse: 100 × 2 × 0.001 = 0.2 Gy,
        ' over a duration of 0.7 − 0.4 = 0.3 s.
        Dim extracted = New MeasurementExtractor(source, New DoseParametrization({copied})).CreateFromRoi(0.4, 0.7).MeasurementItemCollection

        Assert.Equal(0.2, Number(extracted.Items(Dose).Single()), 9)
        Assert.Equal(0.3, Number(extracted.Items(Duration).Single()), 9)
        ' Only item types that the parametrization lists are copied, and the result carries the
        ' virtual measurement flag.
        Assert.True(extracted.Contains(copied))
        Assert.False(extracted.Contains(notCopied))
        Assert.True(extracted.Contains(StandardItemTypes.VirtualMeasurementFlag))
    End Sub

End Class
