Imports System.Globalization
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.Devices.CommonTypes

Public Class FormatTests

    ''' <summary>
    ''' Looks up the list format registered for the item and renders it with the invariant culture,
    ''' so the decimal separator is "." on any machine.
    ''' </summary>
    Private Shared Function Shown(item As MeasurementItem) As FormattedMeasurementItemForStringRepresentation
        Return ListFormatFactory.ListFormats.Format(item).FormatToStringRepresentation(item, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The list shows doses in milligray, and HVL with five decimals in millimetres.
    ''' </summary>
    <Fact>
    Public Sub ListFormatsShowADoseInItsConfiguredUnit()
        ' Registers the list formats that Shown looks up, so it must run before the items are
        ' rendered.
        FormatDefinitions.AppendListFormats()

        Dim dose = Shown(New MeasurementItem(New ValueOfDouble(0.0025, 4, StandardUnits.Gray), New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceTypes.AccuGoldUsbDevice)))
        Dim hvl = Shown(New MeasurementItem(New ValueOfDouble(0.002345, 4, StandardUnits.Meter), New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceTypes.AccuGoldUsbDevice)))

        Assert.Equal("mGy", dose.Unit)
        ' 0.0025 Gy is 2.5 mGy. The value is parsed rather than compared as text, so the number of
        ' digits shown for a dose does not matter.
        Assert.Equal(2.5, Double.Parse(dose.Value, CultureInfo.InvariantCulture), 9)
        Assert.Equal("mm", hvl.Unit)
        ' 0.002345 m is 2.345 mm, shown with five decimals as "2.34500".
        Assert.Equal("2.34500", hvl.Value)
    End Sub

End Class
