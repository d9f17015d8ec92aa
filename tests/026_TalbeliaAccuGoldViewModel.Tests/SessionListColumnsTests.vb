Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.CommonTypes.Profiles
Imports Xunit

''' <summary>
''' The session list's columns: the automatic list profile of the measured sensors, and the column
''' menu that the grid view model offers.
''' </summary>
Public Class SessionListColumnsTests

    ''' <summary>
    ''' Filters by reference identity (Is) and returns the sensors in the profile's item order.
    ''' </summary>
    Private Shared Function SensorsOf(profile As ViewingProfile, itemType As ItemType) As IEnumerable(Of SensorType)
        Return profile.Items.Where(Function(t) t.ItemType Is itemType).Select(Function(t) t.SensorType)
    End Function

    <Fact>
    Public Sub DlpAndDoseDiodeColumnsShowTheirOwnSensorsReadings()
        Dim mapper As New ListViewProfileMapper()
        ' With Multi and the DLP chamber both measured, the dose length product columns take their
        ' readings from the chamber only, not from Multi.
        Dim dlp = mapper.GetProfile(MeasurementCharacteristic.NonFluoroNonMammo, {Sensors.Multi, Sensors.DLPChamber})
        Assert.Equal({Sensors.DLPChamber}, SensorsOf(dlp, ItemTypes.DoseLengthProduct))
        Assert.Equal({Sensors.DLPChamber}, SensorsOf(dlp, ItemTypes.DoseLengthProductRate))
        Dim withDiode = mapper.GetProfile(MeasurementCharacteristic.NonFluoroNonMammo, {Sensors.Multi, Sensors.DLPChamber, Sensors.mA, Sensors.DoseDiode})
        ' Once mA and the dose diode are added, dose per mAs comes from the diode alone.
        Assert.Equal({Sensors.DoseDiode}, SensorsOf(withDiode, ItemTypes.DosePermAs))

        ' Single throws unless the menu has exactly one DLP chamber entry.
        Dim dlpMenu = New ListResultSelectionMenuViewModel().MenuItems.Single(Function(m) m.Identifier.SensorType Is Sensors.DLPChamber)
        Dim rateGroup = dlpMenu.SubItems.Single(Function(m) m.Identifier.ItemType Is ItemTypes.DoseLengthProductRate)
        ' The overall rate is expected as the last entry of the rate group.
        Assert.Same(ItemTypes.OverallDoseLengthProductRate, rateGroup.SubItems.Last().Identifier.ItemType)
    End Sub

End Class
