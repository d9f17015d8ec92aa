Imports Obdedex.MeasurementFramework.Profiles
Imports Talbelia.Devices.CommonTypes.Profiles

Public Class ProfileTests

    Private Shared Function SensorsIn(profile As ViewingProfile) As IEnumerable(Of SensorType)
        Return profile.Items.Select(Function(t) t.SensorType).Distinct().ToList()
    End Function

    Private Shared Function SensorNamed(name As String) As SensorType
        Select Case name
            Case "IonChamber" : Return Sensors.IonChamber
            Case "DAPChamber" : Return Sensors.DAPChamber
            Case Else : Return Sensors.Multi
        End Select
    End Function

    ''' <summary>
    ''' For a measurement of one sensor, both mappers give a profile that shows that sensor's
    ''' readings and none of the other dose sensors'.
    ''' </summary>
    <Theory>
    <InlineData("IonChamber")>
    <InlineData("DAPChamber")>
    <InlineData("Multi")>
    Public Sub MappersGiveTheProfileOfTheMeasuredSensor(sensorName As String)
        Dim sensor = SensorNamed(sensorName)
        Dim others = {Sensors.IonChamber, Sensors.DAPChamber, Sensors.Multi}.Where(Function(s) Not s.Equals(sensor))

        For Each mapper As MeasurementPropertiesToProfileMapper In {CType(New ListViewProfileMapper(), MeasurementPropertiesToProfileMapper), New MeasureViewProfileMapper()}
            Dim shown = SensorsIn(mapper.GetProfile(MeasurementCharacteristic.NonFluoroNonMammo, {sensor}))
            Assert.Contains(sensor, shown)
            Assert.DoesNotContain(shown, Function(s) others.Contains(s))
        Next
    End Sub

    <Fact>
    Public Sub ListAutoProfileHoldsTheBasicDigitizerItems()
        Dim items = ProfileDefinitionGenerator.CreateListAutoProfile().Items

        Assert.Contains(items, Function(t) t.ItemType.Equals(ItemTypes.StartTime) AndAlso t.SensorType.Equals(Sensors.Digitizer))
        Assert.Contains(items, Function(t) t.ItemType.Equals(ItemTypes.Duration) AndAlso t.SensorType.Equals(Sensors.Digitizer))
        Assert.Contains(items, Function(t) t.ItemType.Equals(ItemTypes.TotalPulseCount) AndAlso t.SensorType.Equals(Sensors.Digitizer))
    End Sub

End Class
