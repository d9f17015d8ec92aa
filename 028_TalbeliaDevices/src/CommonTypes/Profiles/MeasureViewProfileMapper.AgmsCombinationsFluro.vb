' These overrides build the default viewing profiles for the AGMS device in six fluoro sensor
' combinations, one method per combination. Each method creates a ViewingProfileData from the
' inherited AutomaticProfileName, AutomaticProfileGuid and DeviceType members, then adds sixteen
' measurement identifiers in a fixed order. It sets a 4 by 4 grid to match those sixteen items and
' wraps the data in a new ViewingProfile. Every method builds the same layout: kVp and three
' digitizer timing items, a Multi dose group, HVL, a chamber group, Filtration, one variable group
' and an Empty/Null item. The combinations differ only in which chamber group and which variable
' group they use.
Imports System.Collections.ObjectModel
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles
Partial Public Class MeasureViewProfileMapper
    Inherits ProfileMapper

#Region " ProfileForAgmsICClampFluro "

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets a default intenral view profile for the AGMS device type and IC Clamp Fluro view.
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Protected Overrides Function ProfileForAgmsICClampFluro() As ViewingProfile
        ' The name and Guid are the same for all six profiles built here, so nothing in the
        ' identity separates one combination from another. New System.Guid(String) throws a
        ' FormatException if AutomaticProfileGuid is not a valid GUID string.
        Dim data As New ViewingProfileData(AutomaticProfileName, New System.Guid(AutomaticProfileGuid))
        ' The sixteen adds below go into the collection returned by data.Items, and their order is
        ' the only thing that places each item in the grid.
        Dim items As Collection(Of MeasurementItemIdentifierTriple) = data.Items

        ' Items 1 to 4 start every profile in this class: peak kilovoltage from the Multi sensor,
        ' then duration, pulse count and average pulse duration from the Digitizer.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, DeviceType))
        ' Items 5 to 7 are the Multi sensor's dose, dose rate and dose per pulse, in the same
        ' order used for the chamber groups further down.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
        ' HVL from the Multi sensor is item 8 and ends the second group of four.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        ' Items 9 to 11 are the ion chamber's dose group. This is what separates the IC profiles
        ' from the DAP ones, which put DAPChamber items in the same slots.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
        ' Filtration is item 12 in all six profiles.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        ' In both clamp-only profiles, items 13 to 15 are average kV from Multi and the clamp's
        ' current and current rate from the mA sensor.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
        ' The Empty item on the Null sensor fills the sixteenth slot, so the list reaches exactly
        ' ColumnCount times RowCount (4 × 4 = 16).
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

        ' These two values must stay consistent with the number of items above. Adding or removing
        ' an identifier without changing them leaves the list and the grid at different sizes.
        data.ColumnCount = 4
        data.RowCount = 4

        ' The filled data is wrapped in a new ViewingProfile, and a fresh instance is built on
        ' every call.
        Return New ViewingProfile(data)
    End Function
#End Region

#Region " ProfileForAgmsDAPClampFluro "

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets a default intenral view profile for the AGMS device type and Dap Clamp Fluro view.
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Protected Overrides Function ProfileForAgmsDAPClampFluro() As ViewingProfile
        ' Same name and Guid as the IC Clamp profile, so a caller cannot tell the two apart by
        ' identity alone.
        Dim data As New ViewingProfileData(AutomaticProfileName, New System.Guid(AutomaticProfileGuid))
        Dim items As Collection(Of MeasurementItemIdentifierTriple) = data.Items

        ' Items 1 to 8 match the IC Clamp profile exactly.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        ' Items 9 to 11 use the DAP chamber's dose-area product, its rate and its per-pulse value
        ' instead of the ion chamber dose group. This swap is the only difference from the IC
        ' Clamp profile.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
        ' Items 12 to 15 repeat the clamp layout: Filtration, average kV, and mA current and
        ' current rate.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
        ' The Empty/Null item brings the count to 16 for the 4 by 4 grid.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

        data.ColumnCount = 4
        data.RowCount = 4

        Return New ViewingProfile(data)
    End Function
#End Region

#Region " ProfileForAgmsICDDFluro "

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets a default intenral view profile for the AGMS device type and ICDD Fluro view.
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Protected Overrides Function ProfileForAgmsICDDFluro() As ViewingProfile
        ' This profile uses the same shared name and Guid as the other five.
        Dim data As New ViewingProfileData(AutomaticProfileName, New System.Guid(AutomaticProfileGuid))
        Dim items As Collection(Of MeasurementItemIdentifierTriple) = data.Items

        ' Items 1 to 12 match the IC Clamp profile, including the ion chamber dose group in items
        ' 9 to 11.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        ' With no clamp in this combination, items 13 to 15 hold the dose diode's dose, dose rate
        ' and dose per pulse instead of average kV and the mA current pair.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
        ' The Empty/Null item is the sixteenth entry, matching the 4 by 4 grid below.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

        data.ColumnCount = 4
        data.RowCount = 4

        Return New ViewingProfile(data)
    End Function
#End Region

#Region " ProfileForAgmsDAPDDFluro "

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets a default intenral view profile for the AGMS device type and Dap Dd Fluro view.
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Protected Overrides Function ProfileForAgmsDAPDDFluro() As ViewingProfile
        ' This profile also uses the shared name and Guid.
        Dim data As New ViewingProfileData(AutomaticProfileName, New System.Guid(AutomaticProfileGuid))
        Dim items As Collection(Of MeasurementItemIdentifierTriple) = data.Items

        ' Items 1 to 8 are the common kVp, digitizer, Multi dose and HVL block.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        ' The DAP chamber group replaces the ion chamber group in items 9 to 11, just as it does
        ' in the DAP Clamp profile.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        ' Items 13 to 15 come from the dose diode, as in the ICDD profile, because this
        ' combination has no mA clamp.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
        ' The Empty/Null item pads the list to sixteen to fill the grid.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

        data.ColumnCount = 4
        data.RowCount = 4

        Return New ViewingProfile(data)
    End Function
#End Region

#Region " ProfileForAgmsICDDClampFluro "

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets a default intenral view profile for the AGMS device type and ICDD Clamp Fluro view.
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Protected Overrides Function ProfileForAgmsICDDClampFluro() As ViewingProfile
        ' This profile also uses the shared name and Guid.
        Dim data As New ViewingProfileData(AutomaticProfileName, New System.Guid(AutomaticProfileGuid))
        Dim items As Collection(Of MeasurementItemIdentifierTriple) = data.Items

        ' Items 1 to 4 are unchanged from the other profiles.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, DeviceType))
        ' Here the clamp's current and current rate take items 5 and 6, which hold Multi dose and
        ' dose rate elsewhere. Together with the diode group below, this fits all three sensors
        ' into sixteen cells.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
        ' Multi dose per pulse stays at item 7, and HVL stays at item 8, as in every other
        ' profile.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        ' Items 9 to 11 are the ion chamber group, unchanged from the IC profiles.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
        ' Filtration at item 12 is followed by the dose diode group in items 13 to 15. Average kV
        ' from Multi does not appear in this profile.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
        ' The Empty/Null item is the sixteenth entry.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

        data.ColumnCount = 4
        data.RowCount = 4

        Return New ViewingProfile(data)
    End Function
#End Region

#Region " ProfileForAgmsDAPDDClampFluro "

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets a default intenral view profile for the AGMS device type and Dap Dd Clamp Fluro view.
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Protected Overrides Function ProfileForAgmsDAPDDClampFluro() As ViewingProfile
        ' This profile also uses the shared name and Guid.
        Dim data As New ViewingProfileData(AutomaticProfileName, New System.Guid(AutomaticProfileGuid))
        Dim items As Collection(Of MeasurementItemIdentifierTriple) = data.Items

        ' Items 1 to 4 repeat the common kVp and digitizer opening.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, DeviceType))
        ' As in the ICDD Clamp profile, mA current and current rate occupy items 5 and 6. That
        ' leaves Multi dose per pulse and HVL in items 7 and 8.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        ' The DAP chamber's dose-area product group fills items 9 to 11. Apart from this swap, the
        ' profile matches the ICDD Clamp profile item for item.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
        ' Filtration at item 12 is followed by the dose diode trio in items 13 to 15, with no
        ' average kV item.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
        ' The Empty/Null item completes the sixteen needed for ColumnCount and RowCount of 4.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

        data.ColumnCount = 4
        data.RowCount = 4

        Return New ViewingProfile(data)
    End Function
#End Region

End Class
End Namespace
