' Builds the automatic viewing profiles for detector combinations that pair the DAPCheckPlus
' sensor with other sensors. Each override follows the same pattern. It creates a
' ViewingProfileData under the shared automatic name and GUID and adds (item type, sensor, device
' type) triples to its Items collection in display order. It then sets a column and row count and
' wraps the data in a ViewingProfile. In every method the number of triples equals ColumnCount
' times RowCount, with Empty/Null triples used as padding where the readings fall short. Every
' profile starts with DAP and DAP rate from DAPCheckPlus and then Duration from the Digitizer.
#Region "Imports"

Imports System.Collections.ObjectModel
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

#End Region ' Imports

Namespace CommonTypes.Profiles


Partial Public Class MeasureViewProfileMapper
    Inherits ProfileMapper

#Region "Constants"

#End Region

#Region "Methods"

    ''' <summary>
    ''' This is the largest grid in this file: 14 readings from the DAPCheckPlus, DAPChamber,
    ''' DoseDiode, Multi, mA and Digitizer sensors, plus two Empty placeholders, which fill 16
    ''' slots.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDapDDClampAndDapCheck() As ViewingProfile
        ' Every method here builds its profile with the same AutomaticProfileName and
        ' AutomaticProfileGuid, so the profiles differ only in their items and grid size, not in
        ' identity. A GUID string that fails to parse would throw at this point.
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        ' profileItems is the Items collection of profileData itself, so each Add goes straight
        ' into the profile data. The order of the Add calls is the order in which the grid
        ' receives the items.
        Dim profileItems As Collection(Of MeasurementItemIdentifierTriple) = profileData.Items

        ' These first three triples are identical in every method of this file, so these readings
        ' keep the same leading positions whichever other detectors are attached.
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        ' DoseAreaProduct and its rate appear a second time here, told apart from the DAPCheckPlus
        ' pair only by the sensor field of the triple.
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
        ' DoseRatioDDByAgms is added by this method alone among the profiles in this file.
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        ' The two Empty/Null triples pad the 14 readings to 16, which is 4 × 4. Removing one of
        ' them, or adding a reading without removing one, would break the match with the grid size
        ' set below.
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))


        ' 4 columns × 4 rows = 16 slots, matching the 16 triples added above. These counts have to
        ' be changed together with the item list.
        profileData.ColumnCount = 4
        profileData.RowCount = 4

        Return New ViewingProfile(profileData)
    End Function

    ''' <summary>
    ''' Twelve readings fill a 3 × 4 grid exactly, so no padding is needed. The Multi sensor
    ''' supplies five of them: kV average, dose, dose rate, HVL and filtration.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsAndDapCheckFluro() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Dim profileItems As Collection(Of MeasurementItemIdentifierTriple) = profileData.Items

        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        ' The per-pulse items come from different sensors here: DAP per pulse comes from
        ' DAPCheckPlus and dose per pulse from Multi.
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))

        ' 3 columns × 4 rows = 12, equal to the twelve triples above.
        profileData.ColumnCount = 3
        profileData.RowCount = 4

        Return New ViewingProfile(profileData)
    End Function

    ''' <summary>
    ''' Nine readings fill a 3 × 3 grid with no padding. Among the profiles in this file, only this
    ''' one shows Temperature, taken from the IonChamber.
    ''' </summary>
    Protected Overrides Function ProfileForICAndDapCheckFluro() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Dim profileItems As Collection(Of MeasurementItemIdentifierTriple) = profileData.Items

        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
        ' Dose per pulse here comes from the IonChamber, not from DAPCheckPlus. No DAP-per-pulse
        ' item is added in this profile.
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.IonChamber, DeviceType))

        ' 3 × 3 = 9, equal to the nine triples above.
        profileData.ColumnCount = 3
        profileData.RowCount = 3

        Return New ViewingProfile(profileData)
    End Function

    ''' <summary>
    ''' Eight readings plus one Empty placeholder fill the nine slots of a 3 × 3 grid. DAP and DAP
    ''' rate appear once for DAPCheckPlus and once for DAPChamber.
    ''' </summary>
    Protected Overrides Function ProfileForDapAndDapCheckFluro() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Dim profileItems As Collection(Of MeasurementItemIdentifierTriple) = profileData.Items

        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus, DeviceType))
        ' This placeholder brings the item count from 8 to 9 so that it matches 3 × 3.
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

        ' 3 × 3 = 9, which counts the Empty slot above.
        profileData.ColumnCount = 3
        profileData.RowCount = 3

        Return New ViewingProfile(profileData)
    End Function

    ''' <summary>
    ''' The DoseDiode adds dose, dose rate and dose per pulse. Together with the six DAPCheckPlus
    ''' and Digitizer items, that is exactly nine, so no padding is used.
    ''' </summary>
    Protected Overrides Function ProfileForDDAndDapCheckFluro() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Dim profileItems As Collection(Of MeasurementItemIdentifierTriple) = profileData.Items

        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus, DeviceType))

        ' 3 × 3 = 9, equal to the nine triples above.
        profileData.ColumnCount = 3
        profileData.RowCount = 3

        Return New ViewingProfile(profileData)
    End Function

    ''' <summary>
    ''' The mA sensor adds only current and current rate. That leaves eight readings, and one Empty
    ''' triple completes the 3 × 3 grid.
    ''' </summary>
    Protected Overrides Function ProfileForClampAndDapCheckFluro() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Dim profileItems As Collection(Of MeasurementItemIdentifierTriple) = profileData.Items

        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus, DeviceType))
        ' This padding takes the count from 8 to 9 so that it equals ColumnCount × RowCount below.
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

        ' 3 × 3 = 9, which counts the Empty slot above.
        profileData.ColumnCount = 3
        profileData.RowCount = 3

        Return New ViewingProfile(profileData)
    End Function

    ''' <summary>
    ''' Dose and dose rate each appear twice, once from the IonChamber and once from Multi, and the
    ''' sensor field keeps them apart. With HVL and kV average, this makes twelve readings in a 3 ×
    ''' 4 grid.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICAndDapCheckFluro() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Dim profileItems As Collection(Of MeasurementItemIdentifierTriple) = profileData.Items

        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
        ' Dose per pulse is taken from the IonChamber here, not from Multi, even though Multi also
        ' supplies dose in this profile.
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))

        ' 3 columns × 4 rows = 12, equal to the twelve triples above.
        profileData.ColumnCount = 3
        profileData.RowCount = 4

        Return New ViewingProfile(profileData)
    End Function

    ''' <summary>
    ''' The layout matches ProfileForAgmsICAndDapCheckFluro slot for slot, except that the
    ''' DAPChamber DAP pair replaces the IonChamber dose pair and dose per pulse comes from Multi.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDapAndDapCheckFluro() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Dim profileItems As Collection(Of MeasurementItemIdentifierTriple) = profileData.Items

        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
        ' Here dose per pulse comes from Multi, because no IonChamber items are part of this
        ' profile.
        profileItems.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))

        ' 3 × 4 = 12, equal to the twelve triples above. Adding a reading would need a larger grid
        ' or the removal of another item.
        profileData.ColumnCount = 3
        profileData.RowCount = 4

        Return New ViewingProfile(profileData)
    End Function

#End Region ' Methods

End Class


End Namespace
