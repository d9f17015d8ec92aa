Imports System.Globalization
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions
Imports Xunit

''' <summary>
''' The converters themselves implement WPF's IValueConverter, which Mono lacks, so their shared
''' text step (FormattedText, which MeasurementItemToValue, MeasurementItemToFixScaleValue and
''' MeasurementItemToFixScaleUnit call with their format dictionary) is driven here.
''' </summary>
Public Class ConverterTests

    Private Shared Function Item(itemType As ItemType, value As ValueBase) As MeasurementItem
        Return New MeasurementItem(value, New MeasurementItemIdentifierTriple(itemType, Sensors.Multi, DeviceTypes.AccuGoldUsbDevice))
    End Function

    <Fact>
    Public Sub MeasurementItemsTurnIntoValueAndUnitText()
        Dim dose = Item(ItemTypes.Dose, New ValueOfDouble(0.0012345, 4, StandardUnits.Gray))
        Dim german = New CultureInfo("de-DE")

        Assert.Equal("1,235", FormattedText.GetText(dose, StandardFormatFactory.StandardFormats, german, False))
        Assert.Equal("mGy", FormattedText.GetText(dose, StandardFormatFactory.StandardFormats, german, True))

        ' The export dictionary fixes the scale of a unit for all values of a column.
        ExportFormatFactory.StandardFormats.AddOrSet(StandardUnits.Gray, New FormatForValueOfNumeric With {.ScaleMode = ScaleMode.ByFixPrefix, .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.Micro), .DecimalDigits = 0})
        Assert.Equal("1235", FormattedText.GetText(dose, ExportFormatFactory.StandardFormats, CultureInfo.InvariantCulture, False))
        Assert.Equal("µGy", FormattedText.GetText(dose, ExportFormatFactory.StandardFormats, CultureInfo.InvariantCulture, True))

        Dim message = Item(ItemTypes.ErrorMessage, New ValueOfString("Low dose"))
        Assert.Equal("Low dose", FormattedText.GetText(message, StandardFormatFactory.StandardFormats, Nothing, False))
        Assert.Equal(String.Empty, FormattedText.GetText(Nothing, StandardFormatFactory.StandardFormats, Nothing, False))
    End Sub
End Class
