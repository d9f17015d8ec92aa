' Builds the automatic list-view viewing profiles for several sensor combinations. All but one of
' the combinations include a fluoroscopy DAP check sensor. Each override creates a
' ViewingProfileData under the shared automatic name and GUID and calls AddBasicDigitizerItems on
' it first. It then appends measurement item triples in a fixed sequence and wraps the data in a
' new ViewingProfile. Each triple pairs an item type with the sensor that produces it and the
' mapper's DeviceType, so one item type can appear several times when read from different sensors.
' The methods share no state beyond the inherited members they read.
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
    Partial Public Class ListViewProfileMapper
        Inherits ProfileMapper

        ''' <summary>
        ''' Profile for a DAP chamber used alongside the DAP check sensor, showing dose-area product
        ''' from both sensors side by side.
        ''' </summary>
        Protected Overrides Function ProfileForDapAndDapCheckFluro() As ViewingProfile
            ' Every method in this class uses the same AutomaticProfileName and the GUID parsed
            ' from AutomaticProfileGuid, so whichever combination is built, the result carries one
            ' identity; New Guid throws a FormatException if that string is not a valid GUID.
            Dim p As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            ' Called before the With block so the digitizer items precede every item added below
            ' in p.Items.
            AddBasicDigitizerItems(p)
            With p.Items
                ' The same two item types are added once for DAPCheckPlus and once for DAPChamber;
                ' the sensor value is what keeps the triples distinct.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                ' Per-pulse DAP is taken only from DAPCheckPlus, not from the DAP chamber.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus, DeviceType))
                ' UserComment is tied to Sensors.Null because it comes from the user rather than a
                ' sensor; each method in this class adds it as its final item.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            ' A fresh ViewingProfile is built on each call, so callers never share the instance or
            ' its item list.
            Return New ViewingProfile(p)
        End Function

        ''' <summary>
        ''' Profile for a dose diode alongside the DAP check sensor: DAP values from DAPCheckPlus
        ''' plus dose, dose rate and dose per pulse from the diode.
        ''' </summary>
        Protected Overrides Function ProfileForDDAndDapCheckFluro() As ViewingProfile
            Dim p As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(p)
            With p.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                ' The diode supplies the dose group, which sits between the DAP pair and the
                ' digitizer pulse items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(p)
        End Function

        ''' <summary>
        ''' Profile for a current clamp alongside the DAP check sensor, pairing DAP readings with
        ''' tube current from the mA sensor.
        ''' </summary>
        Protected Overrides Function ProfileForClampAndDapCheckFluro() As ViewingProfile
            Dim p As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(p)
            With p.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                ' Current and CurrentRate come from Sensors.mA. This is the only non-digitizer
                ' sensor besides DAPCheckPlus in this profile.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(p)
        End Function

        ''' <summary>
        ''' Profile for the multi-parameter sensor plus an ion chamber alongside the DAP check
        ''' sensor, with dose reported separately by the ion chamber and by Sensors.Multi.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICAndDapCheckFluro() As ViewingProfile
            Dim p As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(p)
            With p.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                ' Dose and DoseRate appear twice in this list, here for IonChamber and again below
                ' for Multi.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))

                ' HVL and KVAverage are beam-quality values read from Sensors.Multi.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                ' Dose per pulse here is taken from the ion chamber, not from the Multi sensor
                ' that also reports dose.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(p)
        End Function


        ''' <summary>
        ''' Profile for the multi-parameter sensor plus a DAP chamber alongside the DAP check
        ''' sensor. It is the first profile's DAP items with the Multi beam-quality and dose group
        ''' inserted before the pulse items.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapAndDapCheckFluro() As ViewingProfile
            Dim p As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(p)
            With p.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                ' DAP is listed for both DAPCheckPlus and DAPChamber, as in
                ' ProfileForDapAndDapCheckFluro.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                ' With no ion chamber or diode in this combination, dose per pulse is read from
                ' Sensors.Multi.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(p)
        End Function

        ''' <summary>
        ''' Profile for the multi-parameter sensor plus a dose diode alongside the DAP check sensor.
        ''' It is the longest list here, with fifteen triples after the digitizer items.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDDAndDapCheckFluro() As ViewingProfile
            Dim p As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(p)
            With p.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                ' HVL is placed ahead of the diode group here, while KVAverage follows it, unlike
                ' the other Multi profiles, which keep them together.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                ' The diode-to-Multi dose ratio is attributed to the DoseDiode sensor, so it is
                ' listed with the diode readings.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                ' DosePerPulse is added for both DoseDiode and Multi, giving two per-pulse entries
                ' distinguished only by sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                ' Filtration from Sensors.Multi is listed after the pulse items and before the
                ' user comment.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(p)
        End Function

        ''' <summary>
        ''' Profile for the multi-parameter sensor plus a current clamp alongside the DAP check
        ''' sensor, combining Multi dose with mA current.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsClampAndDapCheckFluro() As ViewingProfile
            Dim p As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(p)
            With p.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

                ' Current readings from the mA clamp sit between the Multi beam-quality group and
                ' the mAs-normalised dose.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' DosePermAs is attributed to Multi because Multi supplies the dose in this
                ' combination.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(p)
        End Function

        ''' <summary>
        ''' Profile for an ion chamber, a dose diode and a current clamp. Unlike every other method
        ''' in this class, it adds no DAPCheckPlus or DAP chamber items.
        ''' </summary>
        Protected Overrides Function ProfileForICDDAndClampFluro() As ViewingProfile
            Dim p As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(p)
            With p.Items
                ' Dose, rate and per-pulse values are listed first for IonChamber and then
                ' repeated for DoseDiode in the same order.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' DosePermAs is added once per dose sensor, so both ion chamber and diode dose can
                ' be read against the clamp's mAs.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(p)
        End Function

    End Class
End Namespace
