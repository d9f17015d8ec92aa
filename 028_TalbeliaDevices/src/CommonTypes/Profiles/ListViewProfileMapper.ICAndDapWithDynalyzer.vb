' Builds automatic list-view viewing profiles for setups that pair a Dynalyzer with one of four
' dose sensors: a dose diode clamp, an ion chamber, an ion chamber clamp or a DAP chamber, each in
' a plain and a fluoro variant. Every method follows the same steps: it creates a
' ViewingProfileData with the automatic name and guid, lets AddBasicDigitizerItems work on it
' first, appends measurement item triples in a fixed order, then wraps the data in a
' ViewingProfile. The variants differ only in which sensor supplies the dose items and which pulse
' and current items they add. Each call builds a new profile object.
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions
Namespace CommonTypes.Profiles
Partial Public Class ListViewProfileMapper
    Inherits ProfileMapper

    ''' <summary>
    ''' Dose diode clamp with Dynalyzer: Dose, DoseRate and DosePermAs all come from
    ''' Sensors.DoseDiode, and the current items come from Sensors.mA, giving 11 triples after the
    ''' basic digitizer items; no per-pulse or pulse-rate items, unlike the fluoro variant.
    ''' </summary>
    Protected Overrides Function ProfileForDDClampAndDynalyzer() As ViewingProfile

        ' All eight builders in this file pass the same AutomaticProfileName and
        ' AutomaticProfileGuid, so the returned profiles share name and guid and differ only in
        ' their item lists.
        Dim profile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        ' Runs before the With block, so anything it puts into profile.Items comes ahead of the
        ' entries added below; moving the call after the block would change the item order.
        AddBasicDigitizerItems(profile)

        With profile.Items

            ' Every builder in this file starts its own items with these three Sensors.Dynalyzer
            ' triples, in this same order.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))

            ' FullWidthHalfMax, like TotalPulseCount further down, is taken from Sensors.Digitizer
            ' rather than from the dose sensor, in every variant.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            ' Current and CurrentRate from Sensors.mA appear only in the two clamp configurations;
            ' the plain ion chamber and DAP builders add no mA items.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

            ' DosePermAs is read from the same sensor as Dose; here that is the dose diode, while
            ' the ion chamber clamp builders use the ion chamber.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))

            ' UserComment has no measuring sensor, so it is paired with Sensors.Null; it is the
            ' last item in every builder.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

        End With

        ' The data object is filled completely before it is wrapped and returned.
        Return New ViewingProfile(profile)

    End Function

    ''' <summary>
    ''' Fluoro variant of the dose diode clamp profile: the same items as
    ''' ProfileForDDClampAndDynalyzer plus DosePerPulse and PulseRate, so 13 triples instead of 11.
    ''' </summary>
    Protected Overrides Function ProfileForDDClampAndDynalyzerFluro() As ViewingProfile

        Dim profile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(profile)

        With profile.Items

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            ' Each fluoro builder adds a per-pulse value from its own dose sensor; here that
            ' sensor is the dose diode.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))

            ' PulseRate from Sensors.Digitizer sits just before TotalPulseCount in each fluoro
            ' builder and is absent from every plain one.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

        End With

        Return New ViewingProfile(profile)

    End Function

    ''' <summary>
    ''' Ion chamber without clamp: Dose and DoseRate come from Sensors.IonChamber, and there are no
    ''' current items and no DosePermAs, leaving 8 triples.
    ''' </summary>
    Protected Overrides Function ProfileForIcAndDynalyzer() As ViewingProfile

        Dim profile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(profile)

        With profile.Items

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

            ' Swapping the dose source is the only change from the dose diode layout; the
            ' Dynalyzer and Digitizer items stay the same.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

        End With

        Return New ViewingProfile(profile)

    End Function

    ''' <summary>
    ''' Fluoro ion chamber profile: it adds DosePerPulse from Sensors.IonChamber and PulseRate from
    ''' the digitizer to the plain ion chamber list, giving 10 triples.
    ''' </summary>
    Protected Overrides Function ProfileForIcAndDynalyzerFluro() As ViewingProfile

        Dim profile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(profile)

        With profile.Items

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

        End With

        Return New ViewingProfile(profile)

    End Function

    ''' <summary>
    ''' DAP chamber: DoseAreaProduct and DoseAreaProductRate from Sensors.DAPChamber replace the
    ''' dose items, and no mA items are added, giving 8 triples.
    ''' </summary>
    Protected Overrides Function ProfileForDapAndDynalyzer() As ViewingProfile

        Dim profile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(profile)

        With profile.Items

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

            ' The DAP items stand where the Dose and DoseRate items stand in the other builders,
            ' so the rest of the list keeps the same order.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

        End With

        Return New ViewingProfile(profile)

    End Function

    ''' <summary>
    ''' Fluoro DAP profile: it adds DoseAreaProductPerPulse and PulseRate to the plain DAP list,
    ''' giving 10 triples.
    ''' </summary>
    Protected Overrides Function ProfileForDapAndDynalyzerFluro() As ViewingProfile

        Dim profile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(profile)

        With profile.Items

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            ' The per-pulse item comes from the DAP chamber, matching this profile's other
            ' dose-area items.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

        End With

        Return New ViewingProfile(profile)

    End Function

    ''' <summary>
    ''' Ion chamber clamp: the plain ion chamber list plus Current and CurrentRate from Sensors.mA
    ''' and DosePermAs from the ion chamber, giving 11 triples.
    ''' </summary>
    Protected Overrides Function ProfileForIcClampAndDynalyzer() As ViewingProfile

        Dim profile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(profile)

        With profile.Items

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

            ' Unlike the dose diode clamp builder, DosePermAs here reads from Sensors.IonChamber,
            ' matching this profile's dose source.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

        End With

        Return New ViewingProfile(profile)

    End Function

    ''' <summary>
    ''' Ion chamber clamp fluoro: the fullest list here with 13 triples, combining the per-pulse,
    ''' pulse-rate and mA current items around the ion chamber dose items.
    ''' </summary>
    Protected Overrides Function ProfileForIcClampAndDynalyzerFluro() As ViewingProfile

        Dim profile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        AddBasicDigitizerItems(profile)

        With profile.Items

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            ' The current items come after the pulse items and before DosePermAs, the same order
            ' used in the dose diode clamp fluoro builder.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

        End With

        Return New ViewingProfile(profile)

    End Function

End Class
End Namespace
