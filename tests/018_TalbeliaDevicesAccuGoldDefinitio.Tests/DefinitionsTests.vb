Imports System.Globalization
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions
Imports Xunit

Public Class DefinitionsTests

    <Fact>
    Public Sub ItemTypesAndSensorsResolveTheirLabels()
        Assert.Equal("Dose Rate", ItemTypes.DoseRate.LabelResource.Label)
        Assert.Equal("DAP Check Plus", Sensors.DAPCheckPlus.LabelResource.Label)
        ' Light reads the luminance key.
        Assert.Equal("Luminance", Sensors.Light.LabelResource.Label)
        Assert.Equal("Accu Gold Device", DeviceTypes.AccuGoldUsbDevice.LabelResource.Label)
        ' The long label comes from LabelsMatrix where it has the key, else from Labels.
        Assert.Equal("Dose Area Product Rate", ItemTypes.DoseAreaProductRate.LabelResource.LabelLong)
        Assert.Equal("Dose Rate", ItemTypes.DoseRate.LabelResource.LabelLong)
    End Sub

    <Fact>
    Public Sub SetCultureChangesLabelsMadeBeforeAndFallsBackToTheNeutralText()
        Try
            ItemTypes.SetCulture(New CultureInfo("fr-FR"))
            Assert.Equal("Dose", ItemTypes.Dose.LabelResource.Label)
            Assert.Equal("Ion Chamber", Sensors.IonChamber.LabelResource.LabelShort)
        Finally
            ItemTypes.SetCulture(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub SensorTableGivesStandardItemsOnlyToAccuGoldSensors()
        Dim table = SensorItemTypeDefinitions.SensorItemTypes

        Assert.Contains(ItemTypes.Serial, table.ItemIDictionary(Sensors.IonChamber))
        Assert.Contains(ItemTypes.DoseRate, table.ItemIDictionary(Sensors.IonChamber))
        Assert.Contains(ItemTypes.Serial, table.ItemIDictionary(Sensors.Digitizer))
        Assert.DoesNotContain(ItemTypes.CalibrationLab, table.ItemIDictionary(Sensors.Null))
        Assert.Contains(ItemTypes.UserComment, table.ItemIDictionary(Sensors.Null))
    End Sub

    <Fact>
    Public Sub UnitAndValueTableHoldsEveryItemOnceWithItsUnit()
        Dim table = ItemTypeUnitAndValueDefinitionDictionary.Standard

        ' The standard StartTime is a key of its own beside the AccuGold one, so the last entries
        ' are there too.
        Assert.True(table.ContainsKey(StandardItemTypes.VirtualMeasurementFlag))
        Assert.IsType(Of ValueOfDateTime)(table(ItemTypes.StartTime).Item1)
        Dim dap = table(ItemTypes.DoseAreaProductRate)
        Assert.Same(UnitDefinitions.GraySquareMeterPerSecond, dap.Item2)
        Assert.Equal("Gy·m²/s", dap.Item2.Symbol)
        Assert.Same(dap.Item2, DirectCast(dap.Item1, IHaveAUnit).Unit)
        ' The current wave is a wave, as the dose rate and kV waves are.
        Assert.IsType(Of ValueOfWave)(table(ItemTypes.CurrentWave).Item1)
    End Sub

    <Fact>
    Public Sub DefinedConversionUnitsConvertFromTheirBaseUnits()
        Assert.Equal(101.3, UnitDefinitions.HectoPascal.Convert(1013, UnitDefinitions.KiloPascal), 9)
        Assert.Equal(2500.0, UnitDefinitions.SquareMeter.Convert(0.25, UnitDefinitions.SquareCentimeter), 9)
        Assert.Equal(150.0, UnitDefinitions.DLPMeter.Convert(1.5, DirectCast(UnitDefinitions.Centimeter, ConversionUnit)), 9)
        ' Inside the dose-area unit the square metre becomes square centimetres.
        Assert.Equal("Gy·cm²", UnitDefinitions.GraySquareMeter.ConvertSymbol(UnitDefinitions.SquareCentimeter))
        Assert.Equal(10000.0, UnitDefinitions.GraySquareMeter.Convert(1, UnitDefinitions.SquareCentimeter), 9)
        ' The DLP metre shows as m but is not the metre.
        Assert.False(UnitDefinitions.DLPMeter.Equals(StandardUnits.Meter))
        Assert.Equal("Gy/(mA·s)", UnitDefinitions.GrayPerMilliAs.Symbol)
    End Sub

End Class
