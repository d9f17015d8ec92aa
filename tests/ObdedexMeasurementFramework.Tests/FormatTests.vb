Imports System.Globalization
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Xunit

''' <summary>
''' Checks how FormatDictionary turns a measurement item into value and unit text. A format can be
''' registered per item type or per unit. Without one, the prefix follows the size of the value and
''' the digits come from the value itself. A second test drives the shared unit conversion table of
''' StandardFormatFactory. Because that table is static state, it is cleared in a Finally block so
''' later formatting sees no conversion.
''' </summary>
Public Class FormatTests

    Private Shared ReadOnly DoseRate As New ItemType(New Guid("11111111-0000-0000-0000-000000000021"), Nothing, StandardItemTypeCategories.Main)
    Private Shared ReadOnly Ratio As New ItemType(New Guid("11111111-0000-0000-0000-000000000022"), Nothing, StandardItemTypeCategories.Main)
    Private Shared ReadOnly Voltage As New ItemType(New Guid("11111111-0000-0000-0000-000000000023"), Nothing, StandardItemTypeCategories.Main)
    Private Shared ReadOnly Multi As New SensorType(New Guid("22222222-0000-0000-0000-000000000021"), Nothing)

    ''' <summary>
    ''' Wraps a value as an item of the given type on the Multi sensor and the empty device type,
    ''' which is enough for the format lookup.
    ''' </summary>
    Private Shared Function Item(itemType As ItemType, value As ValueBase) As MeasurementItem
        Return New MeasurementItem(value, New MeasurementItemIdentifierTriple(itemType, Multi, StandardDeviceTypes.Empty))
    End Function

    ''' <summary>
    ''' Looks up the format for the item, renders it with the culture, and joins value and unit with
    ''' one space. A value without a unit therefore ends in a trailing space, as in "abc ".
    ''' </summary>
    Private Shared Function Text(formats As FormatDictionary, item As MeasurementItem, culture As CultureInfo) As String
        Using formatted = formats.Format(item).FormatToStringRepresentation(item, culture)
            Return formatted.Value & " " & formatted.Unit
        End Using
    End Function

    <Fact>
    Public Sub NumbersShowWithTheirDigitsAndPrefix()
        Dim formats As New FormatDictionary()
        ' Fixed milli prefix with two decimals: 0.0012346 Gy/s becomes 1.2346 mGy/s, shown as
        ' "1.23", and with a comma under de-DE.
        formats.AddOrSet(DoseRate, New FormatForValueOfNumeric With {.ScaleMode = ScaleMode.ByFixPrefix, .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.Milli), .DecimalDigits = 2})
        ' Percentage mode scales by 100 and uses "%" as the unit: 0.987 becomes 98.7 with one
        ' decimal.
        formats.AddOrSet(Ratio, New FormatForValueOfNumeric With {.UsePercentage = True, .DecimalDigits = 1})
        Dim invariant = CultureInfo.InvariantCulture

        Assert.Equal("1.23 mGy/s", Text(formats, Item(DoseRate, New ValueOfDouble(0.0012346, 4, StandardUnits.GrayPerSecond)), invariant))
        Assert.Equal("1,23 mGy/s", Text(formats, Item(DoseRate, New ValueOfDouble(0.0012346, 4, StandardUnits.GrayPerSecond)), New CultureInfo("de-DE")))
        Assert.Equal("98.7 %", Text(formats, Item(Ratio, New ValueOfDouble(0.987, 3, StandardUnits.Empty)), invariant))
        ' No format set: the prefix follows the size, the digits those of the value.
        Assert.Equal("81.23 kV", Text(formats, Item(Voltage, New ValueOfDouble(81234, 4, StandardUnits.Volt)), invariant))
        ' No format is set for this item type, so the prefix is picked from the magnitude:
        ' 0.00000456 Gy is 4.56 µGy, padded to the value's four significant digits as "4.560".
        Assert.Equal("4.560 µGy", Text(formats, Item(Voltage, New ValueOfDouble(0.00000456, 4, StandardUnits.Gray)), invariant))
        ' A format set for a unit applies to every item in that unit.
        formats.AddOrSet(StandardUnits.Volt, New FormatForValueOfNumeric With {.ScaleMode = ScaleMode.Fixed, .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.Kilo), .DecimalDigits = 1})
        ' The fixed kilo prefix with one decimal turns 81234 V into 81.234 kV, shown as "81.2".
        ' This replaces the automatic four-digit "81.23" from before.
        Assert.Equal("81.2 kV", Text(formats, Item(Voltage, New ValueOfDouble(81234, 4, StandardUnits.Volt)), invariant))
        ' Values that are no numbers show as text without unit.
        Assert.Equal("abc ", Text(formats, Item(Ratio, New ValueOfString("abc")), invariant))
    End Sub

    <Fact>
    Public Sub UnitConversionsChangeTheFormattedUnit()
        Dim formats = StandardFormatFactory.StandardFormats
        Dim invariant = CultureInfo.InvariantCulture
        ' The conversion table is shared through StandardFormatFactory, so the Finally clears it
        ' even when an assert fails. Otherwise the Röntgen and minute entries would leak into
        ' other tests.
        Try
            StandardFormatFactory.UnitConverconversions.AddOrSet(StandardConversionUnits.Röntgen)
            ' 0.00876 Gy × 114.155 R per Gy ≈ 0.99999 R, which rounds to four significant digits
            ' as "1.000 R".
            Assert.Equal("1.000 R", Text(formats, Item(DoseRate, New ValueOfDouble(0.00876, 4, StandardUnits.Gray)), invariant))

            StandardFormatFactory.UnitConverconversions.AddOrSet(StandardConversionUnits.SecondToMinute)
            ' Both conversions now apply: 0.001 Gy/s × 114.155 = 0.114155 R/s, and × 60 gives
            ' 6.849 R/min.
            Assert.Equal("6.849 R/min", Text(formats, Item(DoseRate, New ValueOfDouble(0.001, 4, StandardUnits.GrayPerSecond)), invariant))

            StandardFormatFactory.UnitConverconversions.RemoveEntriesForOriginalUnit(StandardUnits.Gray)
            ' Removing the entries for Gray drops the Röntgen conversion but keeps the minute
            ' conversion. 0.001 Gy/s × 60 = 0.06 Gy/min, which the automatic prefix shows as
            ' "60.00 mGy/min".
            Assert.Equal("60.00 mGy/min", Text(formats, Item(DoseRate, New ValueOfDouble(0.001, 4, StandardUnits.GrayPerSecond)), invariant))
        Finally
            StandardFormatFactory.UnitConverconversions.Clear()
        End Try
        ' With the table empty, the same value formats in its own unit again: 0.001 Gy/s is "1.000
        ' mGy/s".
        Assert.Equal("1.000 mGy/s", Text(formats, Item(DoseRate, New ValueOfDouble(0.001, 4, StandardUnits.GrayPerSecond)), invariant))
    End Sub
End Class
