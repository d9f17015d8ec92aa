Imports Obdedex.MeasurementFramework.Units
Imports Xunit

''' <summary>
''' Checks composed units. A unit built from an optional SI prefix and units with exponents derives
''' its symbol and scale factor, matches GrayPerSecond when composed the same way, and converts
''' between compatible units. Conversions through a ConversionUnit apply a factor and offset. The
''' time-base conversion is applied by the power of seconds in the unit.
''' </summary>
Public Class UnitsTests

    <Fact>
    Public Sub PrefixedUnitComposesItsSymbolAndConvertsToTheBaseUnit()
        ' Milli prefix on Gray gives the symbol "mGy" and a factor of 0.001 toward Gray.
        Dim milliGray = New Unit(New SIMetricPrefix(MetricPrefix.Milli), StandardUnits.Gray.ToUnitWithExponent())

        Assert.Equal("mGy", milliGray.Symbol)
        ' 5 mGy × 0.001 = 0.005 Gy. The reverse conversion below divides: 5 Gy / 0.001 = 5000 mGy.
        Assert.Equal(0.005, milliGray.ConvertTo(5, StandardUnits.Gray), 12)
        Assert.Equal(5000.0, StandardUnits.Gray.ConvertTo(5, milliGray), 9)
        ' Gray and Second do not share a base unit, so the conversion throws instead of returning
        ' a number.
        Assert.Throws(Of InvalidOperationException)(Function() milliGray.ConvertTo(1, StandardUnits.Second))
    End Sub

    <Fact>
    Public Sub ComposedUnitsAreEqualByTheirSymbol()
        ' Gray to the power 1 and Second to the power −1 form the same rate as the predefined
        ' GrayPerSecond.
        Dim rate = New Unit(New UnitWithExponent(StandardUnits.Gray), New UnitWithExponent(StandardUnits.Second, -1))
        Dim perMilliAmpereSecond = New Unit(StandardUnits.Gray.ToUnitWithExponent(),
                                            New Unit(New SIMetricPrefix(-3), StandardUnits.Ampere.ToUnitWithExponent(), StandardUnits.Second.ToUnitWithExponent()).ToUnitWithExponent(-1))

        Assert.Equal("Gy/s", StandardUnits.GrayPerSecond.Symbol)
        Assert.True(rate = StandardUnits.GrayPerSecond)
        Assert.Equal(StandardUnits.GrayPerSecond.GetHashCode(), rate.GetHashCode())
        Assert.Equal("Gy/(mA·s)", perMilliAmpereSecond.Symbol)
        ' The milli prefix sits in the denominator, so the factor is 1 / 0.001 = 1000, and the
        ' symbol puts the composed unit in parentheses.
        Assert.Equal(1000.0, perMilliAmpereSecond.Factor, 9)
    End Sub

    <Fact>
    Public Sub TimeBaseConversionScalesRatesByTheInversePower()
        Dim toMinute = StandardConversionUnits.SecondToMinute

        ' 120 s / 60 = 2 min.
        Assert.Equal(2.0, StandardUnits.Second.Convert(120, toMinute), 12)
        Assert.Equal("min", StandardUnits.Second.ConvertSymbol(toMinute))
        ' Seconds carry exponent −1 in Gy/s, so the factor is inverted: 1 Gy/s × 60 = 60 Gy/min.
        Assert.Equal(60.0, StandardUnits.GrayPerSecond.Convert(1, toMinute), 12)
        Assert.Equal("Gy/min", StandardUnits.GrayPerSecond.ConvertSymbol(toMinute))
        ' A unit without seconds is left alone.
        Assert.False(StandardUnits.Gray.IsConvertedBy(toMinute))
        ' A unit without seconds keeps its value unchanged, so 3 Gy stays 3.
        Assert.Equal(3.0, StandardUnits.Gray.Convert(3, toMinute))
        Assert.Equal("min", toMinute.Prefix.PrefixSymbol)
    End Sub

    <Fact>
    Public Sub FactorAndOffsetConversion()
        ' Factor 1.8 and offset 32 relative to Celsius: 100 × 1.8 + 32 = 212 °F.
        Dim fahrenheit = New ConversionUnit("Degree Fahrenheit", "°F", 1.8, 32, New SIMetricPrefix(0), StandardUnits.Celsius)

        Assert.Equal(212.0, StandardUnits.Celsius.Convert(100, fahrenheit), 9)
        Assert.Equal(1.0, StandardUnits.Gray.Convert(1, StandardConversionUnits.Sievert), 12)
        ' The Röntgen conversion multiplies by 114.155, checked to three decimals; the Sievert
        ' conversion leaves the number unchanged.
        Assert.Equal(114.155, StandardUnits.Gray.Convert(1, StandardConversionUnits.Röntgen), 3)
    End Sub

End Class
