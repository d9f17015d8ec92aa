' Builds the fixed automatic viewing profiles for six sensor combinations that all include the
' DAPCheckPlus sensor, each overriding a ProfileMapper method. Every method follows the same path:
' create a ViewingProfileData under the inherited automatic name and GUID, append
' MeasurementItemIdentifierTriple entries (item type, sensor, inherited DeviceType) to its Items
' list, set a column and row count, and wrap the data in a new ViewingProfile. The order of the
' Add calls fixes each item's position in the list. In every method the item count equals
' ColumnCount times RowCount, 12 for a 3 by 4 grid and 16 for a 4 by 4 grid, with Empty/Null
' triples filling unused cells.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
Partial Public Class MeasureViewProfileMapper
    Inherits ProfileMapper

    ''' <summary>
    ''' Profile for the DAP clamp with DAPCheckPlus: readings from two DAP sources, the mA sensor
    ''' and the Digitizer, laid out in a 3 by 4 grid.
    ''' </summary>
    Protected Overrides Function ProfileForDapClampAndDapCheckFluro() As ViewingProfile
        Dim viewingProfileData As ViewingProfileData
        ' All six methods pass the same AutomaticProfileName and AutomaticProfileGuid, so the
        ' profiles they return share one identity and differ only in their items and grid size.
        viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With viewingProfileData.Items
            ' In every method the first two entries are DAPCheckPlus dose area product and its
            ' rate, and the third is Duration from the Digitizer.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus,
                                                     DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus,
                                                     DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            ' The DAPChamber supplies a second, separate pair of DAP and DAP rate readings
            ' alongside the DAPCheckPlus pair.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            ' Here DAP per pulse comes from the DAPChamber, whereas the DD clamp profile takes it
            ' from DAPCheckPlus.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
            ' Ten real readings leave two of the twelve cells unused, and these two Empty/Null
            ' triples fill them. A new reading should replace one of them so that the count stays
            ' at 12.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With
        ' 3 columns times 4 rows gives 12 cells, matching the 12 triples added above.
        viewingProfileData.ColumnCount = 3
        viewingProfileData.RowCount = 4

        ' The filled data object is handed to the ViewingProfile constructor and is not touched
        ' again here.
        Return New ViewingProfile(viewingProfileData)
    End Function

    ''' <summary>
    ''' Profile for the DD clamp with DAPCheckPlus. Dose readings come from the DoseDiode in place
    ''' of the DAPChamber readings used by the DAP clamp profile, again in a 3 by 4 grid.
    ''' </summary>
    Protected Overrides Function ProfileForDDClampAndDapCheckFluro() As ViewingProfile
        Dim viewingProfileData As ViewingProfileData
        viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With viewingProfileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus,
                                                     DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus,
                                                     DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            ' Dose, dose rate and, further down, dose per pulse all use the DoseDiode sensor.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            ' With no DAPChamber in this set, DAP per pulse is taken from DAPCheckPlus.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus,
                                                     DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
            ' Eleven real readings plus this one Empty/Null triple make 12, filling the 3 by 4
            ' grid.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With
        ' 3 times 4 equals 12, matching the item count above.
        viewingProfileData.ColumnCount = 3
        viewingProfileData.RowCount = 4

        Return New ViewingProfile(viewingProfileData)
    End Function

    ''' <summary>
    ''' Profile for the Agms IC, DD and DAPCheckPlus combination: 16 readings with no padding, in a
    ''' 4 by 4 grid.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICDDAndDapCheckFluro() As ViewingProfile
        Dim viewingProfileData As ViewingProfileData
        viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With viewingProfileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus,
                                                     DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus,
                                                     DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            ' Dose is listed three times in this profile, from IonChamber, DoseDiode and Multi.
            ' The triples stay distinct because the sensor part differs.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus,
                                                     DeviceType))
            ' The Multi sensor supplies HVL, kV average, dose, dose rate and filtration, all
            ' grouped at the end of the list.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        End With
        ' 4 times 4 equals 16, exactly the number of triples. With no Empty entry to replace,
        ' adding a reading would also require enlarging the grid.
        viewingProfileData.ColumnCount = 4
        viewingProfileData.RowCount = 4

        Return New ViewingProfile(viewingProfileData)
    End Function

    ''' <summary>
    ''' Profile for the Agms IC, clamp and DAPCheckPlus combination. It adds mA current readings to
    ''' the IonChamber and Multi set and fills all 16 cells.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICClampAndDapCheckFluro() As ViewingProfile
        Dim viewingProfileData As ViewingProfileData
        viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With viewingProfileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus,
                                                     DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus,
                                                     DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            ' The mA sensor supplies current and current rate, the same pair used by the DAP clamp
            ' profile.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' Dose per mAs is taken from the IonChamber here, while the Agms DAP clamp profile
            ' takes it from Multi.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        End With
        ' Sixteen triples fill the 4 by 4 grid with no Empty entries.
        viewingProfileData.ColumnCount = 4
        viewingProfileData.RowCount = 4

        Return New ViewingProfile(viewingProfileData)
    End Function

    ''' <summary>
    ''' Profile for the Agms DAP, DD and DAPCheckPlus combination. It combines DAPChamber, Multi and
    ''' DoseDiode readings, with 15 readings and one Empty entry in a 4 by 4 grid.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDapDDAndDapCheckFluro() As ViewingProfile
        Dim viewingProfileData As ViewingProfileData
        viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With viewingProfileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus,
                                                     DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus,
                                                     DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            ' DAPChamber supplies its own DAP and DAP rate in addition to the DAPCheckPlus pair at
            ' the top.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber,
                                                     DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            ' The DD-by-Agms dose ratio is registered under the DoseDiode sensor, not under Multi.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            ' This Empty/Null triple brings 15 readings up to the 16 cells of the grid.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With
        ' 4 times 4 equals 16, matching the count including the Empty entry.
        viewingProfileData.ColumnCount = 4
        viewingProfileData.RowCount = 4

        Return New ViewingProfile(viewingProfileData)
    End Function

    ''' <summary>
    ''' Profile for the Agms DAP, clamp and DAPCheckPlus combination. It is the same as the Agms DAP
    ''' and DD profile except that mA current readings replace the DoseDiode readings.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDapClampAndDapCheckFluro() As ViewingProfile
        Dim viewingProfileData As ViewingProfileData
        viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With viewingProfileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus,
                                                     DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus,
                                                     DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber,
                                                     DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' Dose per mAs comes from the Multi sensor here, unlike the IonChamber source in the
            ' Agms IC clamp profile.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            ' Fifteen real readings plus this Empty/Null triple make the 16 needed for the grid.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With
        ' 4 times 4 equals 16, matching the item count above.
        viewingProfileData.ColumnCount = 4
        viewingProfileData.RowCount = 4

        Return New ViewingProfile(viewingProfileData)
    End Function

End Class
End Namespace
