' Builds the automatic viewing profiles for measurement setups that pair a Dynalyzer with other
' sensors, such as an ion chamber, a DAP chamber, a dose diode, an Agms multi-sensor or an mA
' clamp. Each override creates a fresh ViewingProfileData under the shared automatic name and GUID
' and seeds it with AddBasicDigitizerItems. It then appends identifier triples of item type,
' sensor and DeviceType, and wraps the data in a ViewingProfile. The order of the Add calls is the
' order the items end up in the profile's item list, after the basic digitizer items.
Imports Obdedex.MeasurementFramework.Dynalyzer
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
    Partial Public Class ListViewProfileMapper
        Inherits ProfileMapper

#Region "Private Constants"

#End Region 'Private Constants

#Region "Protected Methods"

        '************************************************************************************************
        ' Specialized Profiles
        '************************************************************************************************

        Protected Overrides Function ProfileForICDDClampAndDynalyzerFluro() As ViewingProfile
            ' Guid.Parse throws a FormatException if AutomaticProfileGuid is not a valid GUID
            ' string. Each call builds its own ViewingProfileData, so no two calls share an item
            ' list.
            Dim tempData As New ViewingProfileData(AutomaticProfileName, Guid.Parse(AutomaticProfileGuid))
            ' Must run before the With block, so the basic digitizer items come ahead of every
            ' sensor-specific item added below.
            AddBasicDigitizerItems(tempData)
            With tempData.Items
                ' The three kV readings come from the Dynalyzer, while full width at half maximum
                ' and the pulse items are taken from the digitizer.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                ' The same four dose items are listed first for the ion chamber and then for the
                ' dose diode. A triple differs by its sensor, so the repeated item types name
                ' distinct entries.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                ' Current and its rate come from the mA clamp sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' Pulse rate appears only in the fluoro variants in this file, alongside the
                ' per-pulse dose items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' UserComment uses Sensors.Null because it is not tied to any sensor reading. It
                ' is the last item in every profile built here.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            ' The finished data becomes the returned profile. Nothing else keeps a reference to
            ' tempData, so items added after this point would not reach the profile through this
            ' method.
            Return New ViewingProfile(tempData)
        End Function

        ''' <summary>
        ''' This is the non-fluoro DAP profile. Compared with ProfileForDapDDClampAndDynalyzerFluro,
        ''' it leaves out DAP per pulse, diode dose per pulse and pulse rate, and keeps the rest in
        ''' the same order.
        ''' </summary>
        Protected Overrides Function ProfileForDapDDClampAndDynalyzer() As ViewingProfile
            Dim tempData As New ViewingProfileData(AutomaticProfileName, Guid.Parse(AutomaticProfileGuid))
            AddBasicDigitizerItems(tempData)
            With tempData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                ' The DAP chamber takes the place of the ion chamber used in
                ' ProfileForICDDClampAndDynalyzerFluro. It supplies dose area product and its rate
                ' rather than dose items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                ' The diode here lists only three dose items, because the per-pulse item belongs
                ' to the fluoro variant.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' Without pulse rate, the only digitizer pulse item in this profile is the total
                ' count.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(tempData)
        End Function

        Protected Overrides Function ProfileForDapDDClampAndDynalyzerFluro() As ViewingProfile
            Dim tempData As New ViewingProfileData(AutomaticProfileName, Guid.Parse(AutomaticProfileGuid))
            AddBasicDigitizerItems(tempData)
            With tempData.Items
                ' The Dynalyzer block matches the other profiles, so the kV columns stay in the
                ' same relative place across these setups.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                ' The per-pulse DAP item, together with diode dose per pulse and pulse rate
                ' further down, makes up what this fluoro profile adds over
                ' ProfileForDapDDClampAndDynalyzer.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                ' Current and current rate are read from the mA clamp, as in the other clamp
                ' profiles in this file.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(tempData)
        End Function

        Protected Overrides Function ProfileForAgmsAndDynalyzer() As ViewingProfile
            Dim tempData As New ViewingProfileData(AutomaticProfileName, Guid.Parse(AutomaticProfileGuid))
            AddBasicDigitizerItems(tempData)
            With tempData.Items
                ' The Agms profiles keep the Dynalyzer kV block and then take dose, HVL, kV and
                ' filtration from Sensors.Multi rather than from separate chambers or diodes.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                ' KVAverage appears a second time here with Sensors.Multi. Together with the
                ' Dynalyzer entry above, it gives two separate kV average items from different
                ' sensors.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' Filtration is placed after the digitizer pulse count, just ahead of the comment
                ' item.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(tempData)
        End Function

        Protected Overrides Function ProfileForAgmsAndDynalyzerFluro() As ViewingProfile
            Dim tempData As New ViewingProfileData(AutomaticProfileName, Guid.Parse(AutomaticProfileGuid))
            AddBasicDigitizerItems(tempData)
            With tempData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                ' Dose per pulse and, further down, pulse rate are what this fluoro variant adds
                ' to ProfileForAgmsAndDynalyzer. The other items keep the same order.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                ' Pulse rate is placed just ahead of the total pulse count, matching the order
                ' used in the other fluoro profiles.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(tempData)
        End Function

        Protected Overrides Function ProfileForAgmsAndDynalyzerMammo() As ViewingProfile
            Dim tempData As New ViewingProfileData(AutomaticProfileName, Guid.Parse(AutomaticProfileGuid))
            AddBasicDigitizerItems(tempData)
            With tempData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                ' The mammo variant starts from the same Multi items as ProfileForAgmsAndDynalyzer
                ' and leaves out the per-pulse items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                ' Tube anode and tube filter are read from the multi-sensor. They appear only in
                ' this mammo profile.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(tempData)
        End Function

        Protected Overrides Function ProfileForAgmsClampAndDynalyzer() As ViewingProfile
            Dim tempData As New ViewingProfileData(AutomaticProfileName, Guid.Parse(AutomaticProfileGuid))
            AddBasicDigitizerItems(tempData)
            With tempData.Items
                'Add Dynalyzer measurements
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                ' Unlike the other Agms profiles, this one puts the total pulse count inside the
                ' Dynalyzer and digitizer group rather than after the Multi items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                'Add Agms & Talbelia Diode Measurements
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                ' The clamp adds current and current rate from the mA sensor between the Multi
                ' dose rate and dose per mAs items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' Dose per mAs is taken from the multi-sensor here, whereas the DAP and ion
                ' chamber profiles take it from the dose diode or ion chamber.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(tempData)
        End Function

#End Region 'Protected Methods

    End Class
End Namespace
