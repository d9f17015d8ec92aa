Imports Obdedex.MeasurementFramework.Formats.Rendering.ROI
Imports Obdedex.MeasurementFramework.Units
Imports Xunit

Public Class RoiValuesCalculatorTests

    <Fact>
    Public Sub ValuesCoverOnlyTheWindow()
        ' Two pulses of 100 ms at 2 Gy/s (0.1 s to 0.2 s, 0.5 s to 0.6 s); the window 0.4 s to
        ' 0.7 s holds only the second: 0.2 Gy. Its mean leaves the zeros out for Gy/s.
        RoiValuesCalculator.RoiAlgorithmCalculatorBuilderStandardParametrization.Parametrization = New DoseParametrization({})
        RoiValuesCalculator.IgnoreZeroForUnitsCache.IgnoreUnits.Add(StandardUnits.GrayPerSecond)
        Try
            Dim wave = WaveItem(Samples(1000, 2.0, Function(i) (i >= 100 AndAlso i < 200) OrElse (i >= 500 AndAlso i < 600)), 0.001)

            Dim values = RoiValuesCalculator.Calculate({wave}, 0.4, 0.7)

            Assert.Equal(0.2, Number(values.AlgorithmItems.Items(Dose).Single()), 9)
            Assert.Equal(0.3, Number(values.Duration), 9)
            Assert.Equal(2.0, Number(values.AverageItems.Items(DoseRateWave).Single()), 9)
        Finally
            RoiValuesCalculator.IgnoreZeroForUnitsCache.IgnoreUnits.Clear()
            RoiValuesCalculator.RoiAlgorithmCalculatorBuilderStandardParametrization.Parametrization = Nothing
        End Try
    End Sub

End Class
