' Builds the automatic viewing profiles for AccuGold sensor combinations that include a Dynalyzer
' alongside a DAP chamber or an ion chamber, with mammography and fluoroscopy variants. Each
' override of a ProfileMapper member follows the same steps: create a ViewingProfileData under the
' shared automatic name and Guid, seed it with AddBasicDigitizerItems, append measurement
' identifiers for the sensors involved, then wrap the data in a new ViewingProfile. The profiles
' differ only in which item and sensor pairs they append. Every identifier is tagged with
' Me.DeviceType, so the same profile built on mappers with different device types yields different
' triples.
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Profiles

Namespace CommonTypes.Profiles
''' <summary>
''' Partial portion of <see cref="ListViewProfileMapper"/> that deals specifically with Viewing Profiles.
''' </summary>
''' <remarks>Obdedex.MeasurementFramework</remarks>
Partial Public Class ListViewProfileMapper
    Inherits ProfileMapper

#Region "Private Constants"
#End Region

#Region "Automatic Profiles; One for each combination of interferences"

#Region "Non-fluoro Profiles"

    ''' <inheritdoc/>
    ''' <remarks>AccuGold</remarks>
    Protected Overrides Function ProfileForAgmsDapAndDynalyzerMammo() As ViewingProfile

        ' Every profile in this file uses the same AutomaticProfileName and AutomaticProfileGuid,
        ' so the name and Guid alone cannot tell these combinations apart; only the item list
        ' differs.
        Dim vpd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        ' The basic digitizer items go in first, so they sit ahead of everything added below in
        ' vpd.Items; moving this call after the With block would change the item order.
        AddBasicDigitizerItems(vpd)

        ' Each MeasurementItemIdentifierTriple pairs an item type with a source sensor and this
        ' mapper's device type. The same item type taken from two sensors gives two separate
        ' entries: KVAverage is added once for the Dynalyzer and again for Multi.
        With vpd.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, Me.DeviceType))

            ' FullWidthHalfMax comes from the digitizer, not the Dynalyzer, even though it sits
            ' among the kV readings.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, Me.DeviceType))

            ' In the DAP variants the dose readings are dose-area product and its rate from the
            ' DAP chamber, where the IC variants use Dose and DoseRate from the ion chamber.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))

            ' As a mammography profile, this one adds Filtration, TubeAnode and TubeFilter from
            ' the Multi sensor. Unlike the IC mammo profile, it adds no mA current items and no
            ' DosePermAs.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, Me.DeviceType))

            ' Every profile here ends with UserComment on Sensors.Null, which ties it to no
            ' measuring sensor.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
        End With

        ' The finished data is handed to the ViewingProfile constructor, so vpd must be fully
        ' populated before this line.
        Return New ViewingProfile(vpd)
    End Function

    ''' <inheritdoc/>
    ''' <remarks>AccuGold</remarks>
    Protected Overrides Function ProfileForAgmsICClampAndDynalyzer() As ViewingProfile

        ' Same shared automatic name and Guid as the other profiles; only the items below set this
        ' ion-chamber, non-fluoro combination apart.
        Dim vpd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(vpd)

        With vpd.Items

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, Me.DeviceType))

            ' With the ion chamber, dose and dose rate are taken from Sensors.IonChamber, unlike
            ' the DAP profiles, which use DAPChamber dose-area items.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))

            ''Add Multi Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
            ' The Multi group here is KVAverage, Dose and HVL only; the mammo variant extends it
            ' with filtration and tube items.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))

            'Add Current Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
            ' The current and current-rate pair from the mA sensor appears in every IC and DAP
            ' clamp profile here, but not in ProfileForAgmsDapAndDynalyzerMammo.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))

            ' DosePermAs is taken from the ion chamber, not the mA sensor, and it is added only in
            ' the three IC clamp profiles.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
        End With

        Return New ViewingProfile(vpd)
    End Function

    ''' <inheritdoc/>
    ''' <remarks>AccuGold</remarks>
    Protected Overrides Function ProfileForAgmsICClampAndDynalyzerFluro() As ViewingProfile

        ' The fluoroscopy variant of the IC clamp profile starts the same way as the non-fluoro
        ' one, with the same name, Guid and basic digitizer items.
        Dim vpd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(vpd)

        With vpd.Items

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, Me.DeviceType))
            ' The pulse items are what set fluoro apart: ion-chamber DosePerPulse and digitizer
            ' PulseRate go in before TotalPulseCount, and Multi also gains DosePerPulse further
            ' down.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
            ' DosePerPulse is requested from Multi as well as from the ion chamber above, giving
            ' two separate triples.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))


            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))

            ' DosePermAs stays in the fluoro variant too, after the mA items and before
            ' UserComment.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
        End With

        Return New ViewingProfile(vpd)
    End Function

    ''' <inheritdoc/>
    ''' <remarks>AccuGold</remarks>
    Protected Overrides Function ProfileForAgmsICClampAndDynalyzerMammo() As ViewingProfile

        ' Mammography IC clamp profile: the same ion-chamber and mA items as the plain IC clamp
        ' profile, plus mammography-specific Multi items.
        Dim vpd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(vpd)

        With vpd.Items

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
            ' Filtration, TubeAnode and TubeFilter appear only in the two mammo profiles. They
            ' come after HVL, so the first three Multi items keep the same order as in the other
            ' profiles.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))

            ' As in the other IC profiles, DosePermAs comes from the ion chamber and is placed
            ' just before UserComment.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))

        End With

        Return New ViewingProfile(vpd)
    End Function

    ''' <inheritdoc/>
    ''' <remarks>AccuGold</remarks>
    Protected Overrides Function ProfileForAgmsDapClampAndDynalyzer() As ViewingProfile

        ' DAP clamp profile without fluoro: DAP-chamber dose items plus mA current items, and no
        ' DosePermAs.
        Dim vpd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(vpd)

        With vpd.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, Me.DeviceType))

            ' Dose-area product and its rate come from the DAP chamber, not from the ion chamber
            ' used by the IC profiles.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))

            ' The mA current pair is what sets this profile apart from
            ' ProfileForAgmsDapAndDynalyzerMammo, besides the mammography Multi items.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
        End With

        Return New ViewingProfile(vpd)
    End Function
#End Region

#Region "Fluoro Profiles"
    ''' <inheritdoc/>
    ''' <remarks>AccuGold</remarks>
    Protected Overrides Function ProfileForAgmsDapClampAndDynalyzerFluro() As ViewingProfile

        ' Fluoroscopy DAP clamp profile, built the same way as the non-fluoro DAP clamp profile,
        ' with per-pulse items added.
        Dim vpd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(vpd)

        With vpd.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))
            ' DoseAreaProductPerPulse from the DAP chamber plays the part that ion-chamber
            ' DosePerPulse plays in the IC fluoro profile, and PulseRate from the digitizer
            ' follows it.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
            ' Multi DosePerPulse appears in both fluoro profiles, whatever chamber supplies the
            ' main dose reading.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))

            ' The mA items close the sensor list here; as in the other DAP profiles, no DosePermAs
            ' is added before UserComment.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))


            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
        End With

        ' Same wrapping step as the other profiles; the caller gets a new ViewingProfile each
        ' call, built from a freshly created ViewingProfileData.
        Return New ViewingProfile(vpd)
    End Function
#End Region

#End Region

End Class
End Namespace
