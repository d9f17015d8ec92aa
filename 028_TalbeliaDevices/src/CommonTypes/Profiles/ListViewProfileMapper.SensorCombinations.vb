' Builds the automatic list-view viewing profiles, with one override for each sensor combination,
' and each call returns a new ViewingProfile. Every method takes the same path: it creates a
' ViewingProfileData with the shared automatic name and Guid, lets AddBasicDigitizerItems add its
' common items, appends the combination's own items as item-type, sensor and DeviceType triples,
' and wraps the data in a ViewingProfile. The combinations differ in which dose quantity and
' sensor they show, and in whether they add current items from Sensors.mA and pulse items. Each
' list ends with a UserComment item bound to Sensors.Null.
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles
Partial Public Class ListViewProfileMapper
    Inherits ProfileMapper

    ''' <summary>
    ''' Profile for the IonChamber sensor alone. It appends six items: dose, dose rate and
    ''' temperature from the chamber, air pressure and total pulse count from the digitizer, and the
    ''' user comment.
    ''' </summary>
    Protected Overrides Function ProfileForIC() As ViewingProfile
        ' Every override in this file passes the same AutomaticProfileName and the same Guid
        ' parsed from AutomaticProfileGuid, so the profiles share one name and identity and differ
        ' only in their item lists.
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        ' Called before the With block so that the digitizer's shared items are in the collection
        ' before the sensor-specific items are appended.
        AddBasicDigitizerItems(profileData)
        With profileData.Items
            ' Each triple names what is measured (ItemTypes), where it comes from (Sensors) and
            ' the device (DeviceType). The same ItemTypes value with another sensor is a separate
            ' item, as the IonChamber and DoseDiode dose entries in ProfileForICDD show.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.IonChamber, DeviceType))
            ' Air pressure is read from Sensors.Digitizer rather than from the chamber, even in a
            ' chamber profile. The DAP and ICDD lists follow the same pattern.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.AirPressure, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            ' The comment is not tied to a measuring sensor, so it uses Sensors.Null. Every list
            ' in this file ends with this entry.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With
        ' The profile is built from the finished data, so all items must be added before this
        ' line.
        Return New ViewingProfile(profileData)
    End Function


    ''' <summary>
    ''' Mirrors ProfileForIC with DAPChamber items. Dose-area product and its rate take the place of
    ''' dose and dose rate, and temperature comes from the DAPChamber.
    ''' </summary>
    Protected Overrides Function ProfileForDAP() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        AddBasicDigitizerItems(profileData)
        With profileData.Items
            ' DoseAreaProduct is only ever paired with Sensors.DAPChamber in this file, never with
            ' a dose sensor.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.DAPChamber, DeviceType))
            ' Air pressure and pulse count still come from the digitizer, as in ProfileForIC.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.AirPressure, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With
        Return New ViewingProfile(profileData)
    End Function

    ''' <summary>
    ''' Combines the IonChamber and DoseDiode sensors. At eleven appended items it is the longest
    ''' list in the file.
    ''' </summary>
    Protected Overrides Function ProfileForICDD() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        AddBasicDigitizerItems(profileData)
        With profileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            ' Dose and DoseRate appear a second time, keyed to the DoseDiode. The sensor field is
            ' what keeps these triples distinct from the IonChamber ones above.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            ' Temperature is listed only for the IonChamber, not for the DoseDiode.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.AirPressure, Sensors.Digitizer, DeviceType))
            ' Trigger level, trigger sensor and pulse rate from the digitizer appear only in this
            ' profile, apart from the pulse rate that the Fluro variants also add.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerSensor, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With
        Return New ViewingProfile(profileData)
    End Function

    ''' <summary>
    ''' DAPChamber plus DoseDiode. Unlike ProfileForDAP, it lists no temperature or air pressure
    ''' items.
    ''' </summary>
    Protected Overrides Function ProfileForDAPDD() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        AddBasicDigitizerItems(profileData)
        With profileData.Items
            ' The DAPChamber supplies area-product values while the diode supplies plain dose, so
            ' both quantities are shown side by side.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With
        Return New ViewingProfile(profileData)
    End Function

    ''' <summary>
    ''' DoseDiode with Sensors.mA current items. It adds a dose-per-mAs item and, unlike the chamber
    ''' profiles, no pulse count.
    ''' </summary>
    Protected Overrides Function ProfileForDDAndClamp() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        AddBasicDigitizerItems(profileData)
        With profileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            ' Both current items come from Sensors.mA. The three Clamp profiles and their Fluro
            ' variants add this same pair.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            ' DosePermAs is keyed to the dose sensor, here the DoseDiode, not to Sensors.mA.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With
        Return New ViewingProfile(profileData)
    End Function

    ''' <summary>
    ''' Same layout as ProfileForDDAndClamp, with the IonChamber as the dose sensor.
    ''' </summary>
    Protected Overrides Function ProfileForICAndClamp() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        AddBasicDigitizerItems(profileData)
        With profileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            ' Here DosePermAs switches to the IonChamber to match the dose items above it.
            ' Changing the dose sensor means changing it on all three items.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With
        Return New ViewingProfile(profileData)
    End Function

    ''' <summary>
    ''' Same layout as the other Clamp profiles, with area-product items from the DAPChamber in
    ''' place of dose.
    ''' </summary>
    Protected Overrides Function ProfileForDAPAndClamp() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        AddBasicDigitizerItems(profileData)
        With profileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            ' The per-mAs item uses DoseAreaProductPermAs, not DosePermAs, to match the
            ' area-product quantity.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAs, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With
        Return New ViewingProfile(profileData)
    End Function


    ''' <summary>
    ''' Extends ProfileForDDAndClamp to ten appended items. It adds current per pulse, total pulse
    ''' count, pulse rate and dose per pulse.
    ''' </summary>
    Protected Overrides Function ProfileForDDAndClampFluro() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        AddBasicDigitizerItems(profileData)
        With profileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            ' CurrentPerPulse comes from Sensors.mA, like the other current items. It appears only
            ' in the three ClampFluro profiles.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulse, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            ' DosePerPulse follows the dose sensor of this profile, the DoseDiode, while the pulse
            ' counting items above come from the digitizer.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With
        Return New ViewingProfile(profileData)
    End Function

    ''' <summary>
    ''' IonChamber counterpart of ProfileForDDAndClampFluro, with the same ten items in the same
    ''' order.
    ''' </summary>
    Protected Overrides Function ProfileForICAndClampFluro() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        AddBasicDigitizerItems(profileData)
        With profileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulse, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            ' As in the diode variant, the per-pulse dose is keyed to the profile's dose sensor,
            ' here the IonChamber.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With
        Return New ViewingProfile(profileData)
    End Function

    ''' <summary>
    ''' DAPChamber counterpart of the ClampFluro profiles, using area-product quantities throughout.
    ''' </summary>
    Protected Overrides Function ProfileForDAPAndClampFluro() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        AddBasicDigitizerItems(profileData)
        With profileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulse, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAs, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            ' DoseAreaProductPerPulse takes the place of DosePerPulse and stays on the DAPChamber.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With
        Return New ViewingProfile(profileData)

    End Function


    ''' <summary>
    ''' The shortest profile, with three appended items. It lists only luminance and illuminance
    ''' rates from Sensors.Light and the comment, and no pulse or environmental items.
    ''' </summary>
    Protected Overrides Function ProfileForLight() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        AddBasicDigitizerItems(profileData)
        With profileData.Items
            ' Both light items are rates from the same Light sensor.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.LuminanceRate, Sensors.Light, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.IlluminanceRate, Sensors.Light, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With
        Return New ViewingProfile(profileData)
    End Function

    ''' <summary>
    ''' IonChamber profile without clamp items. It adds per-pulse dose, pulse rate and pulse count
    ''' to the basic dose and rate.
    ''' </summary>
    Protected Overrides Function ProfileForICFluro() As ViewingProfile
        Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        AddBasicDigitizerItems(profileData)
        With profileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            ' DosePerPulse is keyed to the IonChamber, while PulseRate and TotalPulseCount below
            ' it come from the digitizer.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With
        Return New ViewingProfile(profileData)

    End Function

End Class
End Namespace
