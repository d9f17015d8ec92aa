' Builds the automatic list-view viewing profile for each sensor combination of the Agms device
' family, overriding the profile factories that ProfileMapper declares as overridable. Each
' override follows the same steps. It creates a ViewingProfileData under the shared automatic name
' and GUID, and lets AddBasicDigitizerItems seed it first. It then appends a fixed run of
' MeasurementItemIdentifierTriple entries and wraps the data in a ViewingProfile. A triple is an
' item type, the sensor that supplies it and Me.DeviceType, so the same item type can appear more
' than once when different sensors report it. Every profile ends with a UserComment item.
Imports Obdedex.MeasurementFramework.Definitions
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
    Partial Public Class ListViewProfileMapper
        Inherits ProfileMapper


#Region " ListView Profiles "

        ''' <summary>
        ''' Profile for the DAP chamber combination: Multi-sensor readings plus dose area product
        ''' and its rate from Sensors.DAPChamber, with no current or ion-chamber items.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDAP() As ViewingProfile
            ' Every override uses the same AutomaticProfileName and AutomaticProfileGuid, so the
            ' profiles differ only in their item lists and not in identity; Guid.Parse throws a
            ' FormatException if the constant is not a valid GUID string.
            Dim profileData As New ViewingProfileData(AutomaticProfileName, System.Guid.Parse(AutomaticProfileGuid))
            ' Runs before the With block, so the basic digitizer items sit ahead of every item
            ' added below in profileData.Items.
            Me.AddBasicDigitizerItems(profileData)
            ' The order of the Add calls fixes each item's position in the list; moving a line
            ' changes that position.
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                ' DoseAreaProduct is tied to Sensors.DAPChamber rather than Sensors.Multi, so it
                ' is a separate entry from the Multi dose items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
                ' Pulse count comes from Sensors.Digitizer; every profile in this file except the
                ' plain clamp one adds this item.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                ' UserComment uses Sensors.Null because it is not bound to any sensor, and every
                ' override adds it as its last item.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With
            ' The ViewingProfile is built from the filled data, so all items must be added before
            ' this line.
            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' Profile for the ion chamber plus current clamp combination: Current and CurrentRate from
        ''' Sensors.mA, ion-chamber dose and rate, and Multi readings including DosePermAs.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICClamp() As ViewingProfile
            Dim profileData As New ViewingProfileData(AutomaticProfileName, System.Guid.Parse(AutomaticProfileGuid))
            Me.AddBasicDigitizerItems(profileData)
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
                ' Dose appears twice in this profile, once from Sensors.Multi and once here from
                ' Sensors.IonChamber; the sensor in the triple is what keeps the two entries
                ' apart.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
                ' CurrentRate pairs with the Current item above, and both come from Sensors.mA.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
                ' DosePermAs is added in every override that includes Sensors.mA items except the
                ' dose diode clamp one.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With
            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' Profile for the DAP chamber plus clamp combination. It matches ProfileForAgmsICClamp
        ''' item for item, with the two ion-chamber entries replaced by DoseAreaProduct and
        ''' DoseAreaProductRate from Sensors.DAPChamber.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDAPClamp() As ViewingProfile
            Dim profileData As New ViewingProfileData(AutomaticProfileName, System.Guid.Parse(AutomaticProfileGuid))
            Me.AddBasicDigitizerItems(profileData)
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
                ' DAP chamber readings take the slot the ion-chamber readings hold in the clamp
                ' variant above.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With
            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' Profile for ion chamber plus dose diode. Both Dose and DoseRate appear three times, once
        ''' each for Sensors.Multi, Sensors.IonChamber and Sensors.DoseDiode. There is no KVPPV
        ''' item, and KVAverage and HVL are added.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICDD() As ViewingProfile

            Dim profileData As New ViewingProfileData(AutomaticProfileName, System.Guid.Parse(AutomaticProfileGuid))
            Me.AddBasicDigitizerItems(profileData)
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
                ' Ion-chamber readings follow the Multi block, and the dose diode readings come
                ' after Filtration.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With
            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' Profile for DAP chamber plus dose diode. It has the same shape as ProfileForAgmsICDD,
        ''' with the ion-chamber pair replaced by the DAP chamber pair, giving two Dose entries
        ''' (Multi and DoseDiode) and two DoseRate entries.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDAPDD() As ViewingProfile

            Dim profileData As New ViewingProfileData(AutomaticProfileName, System.Guid.Parse(AutomaticProfileGuid))
            Me.AddBasicDigitizerItems(profileData)
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
                ' Placed where ProfileForAgmsICDD adds the ion-chamber dose, so the two profiles
                ' keep matching positions for the shared items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With
            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' Profile for the dose diode alone. It pairs Multi and DoseDiode readings and adds
        ''' DoseRatioDDByAgms, the only override in this file that includes a ratio item.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDD() As ViewingProfile

            Dim profileData As New ViewingProfileData(AutomaticProfileName, System.Guid.Parse(AutomaticProfileGuid))
            Me.AddBasicDigitizerItems(profileData)
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                ' Dose from the diode sits right after the Multi dose so the two dose sources are
                ' adjacent in the list.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
                ' DoseRatioDDByAgms is attributed to Sensors.DoseDiode, not Sensors.Multi.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With
            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' Profile for dose diode plus clamp. Unlike the other clamp profiles it adds neither
        ''' Filtration nor DosePermAs, so its list ends with CurrentRate before UserComment.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDDClamp() As ViewingProfile

            Dim profileData As New ViewingProfileData(AutomaticProfileName, System.Guid.Parse(AutomaticProfileGuid))
            Me.AddBasicDigitizerItems(profileData)
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
                ' Diode dose and rate fill the slot the ion-chamber pair holds in
                ' ProfileForAgmsICClamp.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With
            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' Profile for the clamp alone: Multi readings and Sensors.mA current items, with no
        ''' chamber or diode sensor.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsClamp() As ViewingProfile
            Dim profileData As New ViewingProfileData(AutomaticProfileName, System.Guid.Parse(AutomaticProfileGuid))
            ' The basic digitizer items are still added here, although this override adds no
            ' TotalPulseCount item of its own.
            Me.AddBasicDigitizerItems(profileData)
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                ' Current from Sensors.mA follows the Multi dose, the same position it holds in
                ' the other clamp profiles.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
                ' DosePermAs is added after Filtration and just before UserComment, the same order
                ' used in ProfileForAgmsICClamp and ProfileForAgmsDAPClamp.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With
            ' The returned profile is a new object on each call; nothing is cached, so each call
            ' builds the item list again.
            Return New ViewingProfile(profileData)
        End Function


#End Region ' ListView Profiles

    End Class
End Namespace
