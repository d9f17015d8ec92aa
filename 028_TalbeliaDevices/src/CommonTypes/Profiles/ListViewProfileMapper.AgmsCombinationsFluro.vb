' Builds the list-view viewing profiles for six AGMS sensor combinations by overriding
' ProfileMapper's per-combination profile functions. Each function creates a fresh
' ViewingProfileData under the inherited automatic profile name and GUID and lets
' AddBasicDigitizerItems add the shared items first. It then appends its own measurement items and
' wraps the data in a new ViewingProfile. No state is shared between calls beyond the inherited
' AutomaticProfileName, AutomaticProfileGuid and DeviceType, so each call returns an independent
' object. Items are appended in call order, so moving an .Add moves that item's position in the
' collection.
#Region " Profile Mapping "

Imports Talbelia.Devices.CommonTypes.Profiles
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles

    Partial Public Class ListViewProfileMapper
        Inherits ProfileMapper

#Region "Overridables"

        ''' <summary>
        ''' profile for AGMS DAP Clamp Fluoro
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDAPClampFluro() As ViewingProfile
            ' Every profile in this file uses the same name and GUID, so two profiles differ only
            ' by their items. New Guid parses the string form and throws FormatException if
            ' AutomaticProfileGuid is not a valid GUID.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            ' now build the profile
            AddBasicDigitizerItems(data)
            ' Everything added in this block lands after the items AddBasicDigitizerItems already
            ' put in data.Items, so the common items always come first.
            With data.Items
                ' A triple is item type, source sensor and the mapper's DeviceType. The same
                ' ItemTypes value with a different sensor is a separate entry, so the triple, not
                ' the item type alone, identifies an item.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType)) ' multi from dap
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType)) ' multi from dap
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType)) ' multi from dap
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                ' The dose-area-product trio comes from the DAP chamber, while the dose trio above
                ' comes from Sensors.Multi; the DAP profiles keep both sources side by side.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                ' KVAverage appears only in this profile and in ProfileForAgmsIC; the other fluoro
                ' profiles omit it.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                ' The mA trio marks the clamp variants; ProfileForAgmsDAPDDFluro is this list
                ' without these three items and KVAverage, plus the dose diode trio.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulse, Sensors.mA, DeviceType))
                ' UserComment is bound to Sensors.Null because it is not read from any sensor;
                ' every profile here adds it as its last item. The total for this profile is 16
                ' items after the basic digitizer items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            End With
            ' The caller receives a new ViewingProfile built from data; nothing is cached, so
            ' repeated calls rebuild the list.
            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Profile for AGMS ICDD Fluoro
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICDDFluro() As ViewingProfile
            ' Same name and GUID as every other profile here; only the item list below sets this
            ' profile apart.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            ' now build the profile
            AddBasicDigitizerItems(data)
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' The ion-chamber profiles add PulseAverageDuration where the DAP profiles add
                ' PulseRate; swapping one for the other changes which pulse figure the profile
                ' carries.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType)) ' multi from IC
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType)) ' multi from IC
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType)) ' multi from IC
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                ' Dose appears twice in this profile: once from Sensors.Multi and once from
                ' Sensors.IonChamber. Any code that collapses items by ItemTypes alone would drop
                ' one of them.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))

                ' The dose diode adds a third source for the same Dose, DoseRate and DosePerPulse
                ' item types, giving three entries per type in this profile.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))

                ' Count check: 11 items above the blank line, 3 diode items and this comment item
                ' make 15 items after the basic digitizer items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Profile for AGMS DAP DD Fluoro
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDAPDDFluro() As ViewingProfile
            ' Same opening as the DAP clamp profile: peak kV, pulse count, pulse rate, the Multi
            ' dose trio and HVL.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            ' now build the profile
            AddBasicDigitizerItems(data)
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType)) ' multi from dap
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType)) ' multi from dap
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType)) ' multi from dap
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                ' The DAP chamber trio sits between HVL and Filtration, as in the other DAP
                ' profiles.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                ' The diode trio takes the place of the clamp profile's KVAverage and mA items; 16
                ' minus 4 plus 3 gives 15 items here.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' profile for AGMS ICDD Clamp Fluoro
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICDDClampFluro() As ViewingProfile
            ' The clamp variant of the ICDD profile inserts the mA trio right after the pulse
            ' items instead of near the end.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            ' now build the profile
            AddBasicDigitizerItems(data)
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulse, Sensors.mA, DeviceType))

                ' Only DosePerPulse is taken from Sensors.Multi here. Dose and DoseRate come only
                ' from the ion chamber and diode entries below, unlike the non-clamp ICDD profile.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType)) ' multi from IC
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))

                ' Counting 6 pulse and mA items, 6 Multi and ion chamber items and these 4 gives
                ' 16 items after the basic digitizer items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' profile for AGMS DAP DD Clamp Fluoro
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDAPDDClampFluro() As ViewingProfile
            ' Same shape as the ICDD clamp profile, but it uses PulseRate and the DAP chamber trio
            ' instead of PulseAverageDuration and ion chamber dose items.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            ' now build the profile
            AddBasicDigitizerItems(data)
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulse, Sensors.mA, DeviceType))
                ' As in the other clamp profiles, only DosePerPulse comes from Sensors.Multi; dose
                ' and dose rate come from the diode entries.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType)) ' multi from dap
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' profile for AGMS IC
        ''' </summary>
        Protected Overrides Function ProfileForAgmsIC() As ViewingProfile
            ' Unlike the fluoro profiles, this list has no per-pulse or rate-per-pulse items and
            ' puts TotalPulseCount near the end rather than second.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            ' now build the profile
            AddBasicDigitizerItems(data)
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                ' The Multi and ion chamber entries for Dose and DoseRate are interleaved here
                ' rather than grouped by sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                ' KVPPV appears only in this profile in this file.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                ' DoseRatioICByAgms is bound to the ion chamber sensor, not to Sensors.Multi;
                ' changing the sensor makes it a different triple.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioICByAgms, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' This profile ends with UserComment on Sensors.Null like the others, for 12 items
                ' after the basic digitizer items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(data)
        End Function

#End Region

    End Class

End Namespace

#End Region
