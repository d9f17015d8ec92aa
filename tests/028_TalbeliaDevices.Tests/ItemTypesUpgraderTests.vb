Imports Talbelia.Devices.CommonTypes

Public Class ItemTypesUpgraderTests

    ''' <summary>
    ''' Every item uses the same device, so items differ only in item type and sensor.
    ''' </summary>
    Private Shared ReadOnly Device As DeviceType = DeviceTypes.AccuGoldUsbDevice

    Private Shared Function ItemOf(itemType As ItemType, sensor As SensorType, value As ValueBase) As MeasurementItem
        Return New MeasurementItem(value, New MeasurementItemIdentifierTriple(itemType, sensor, Device))
    End Function

    ''' <summary>
    ''' An old session stored the multi-sensor's duration as Duration and the end-of-exposure delay
    ''' under its old item type; the upgrade renames both and keeps their values.
    ''' </summary>
    <Fact>
    Public Sub UpgradeRenamesOldItemTypesAndKeepsTheirValues()
        Dim measurement As New SingleMeasurement()
        measurement.MeasurementItemCollection.Add(ItemOf(ItemTypes.Duration, Sensors.Multi, New ValueOfDouble(0.25, 4, Obdedex.MeasurementFramework.Units.StandardUnits.Second)))
        measurement.MeasurementItemCollection.Add(ItemOf(ItemTypes.EndOfExposureDelay, Sensors.Digitizer, New ValueOfDouble(0.1, 4, Obdedex.MeasurementFramework.Units.StandardUnits.Second)))

        ' The upgrade changes the measurement's own item collection in place; the test reads the
        ' results back from that same collection.
        ItemTypesUpgrader.UpgradeMeasurement(measurement)

        Dim items = measurement.MeasurementItemCollection
        ' Only the multi sensor's Duration items must be gone; a Duration item of another sensor
        ' would pass this check.
        Assert.False(items.Items(ItemTypes.Duration).Any(Function(i) i.IdentifierTriple.SensorType.Equals(Sensors.Multi)))
        Assert.Equal(0.25, CDbl(items.Items(ItemTypes.KVDuration).Single().Result.Data))
        ' EndOfExposureDelay must be gone for every sensor, and its 0.1 s must reappear under
        ' ActualEndOfExposureDelay.
        Assert.False(items.Contains(ItemTypes.EndOfExposureDelay))
        Assert.Equal(0.1, CDbl(items.Items(ItemTypes.ActualEndOfExposureDelay).Single().Result.Data))
    End Sub

End Class
