' Builds the automatic viewing profiles that this list-view mapper returns when the DAPCheckPlus
' sensor is paired with one of six other sensor combinations. Every override follows the same
' steps. It creates profile data under the shared automatic name and Guid, lets
' AddBasicDigitizerItems seed it, appends the combination's measurement triples, and then wraps
' the data in a ViewingProfile. A triple joins an item type to the sensor that supplies it and to
' the mapper's DeviceType, so one quantity read by two sensors gives two separate entries. In
' every profile, the appended part begins with the DAPCheckPlus area product, its rate and the
' digitizer's total pulse count, and it ends with the user comment.
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles

    Partial Public Class ListViewProfileMapper
        Inherits ProfileMapper

        ''' <summary>
        ''' Profile for the Agms, ion chamber and clamp combination, with sixteen triples after the
        ''' basic items. They cover ion chamber dose, rate and dose per pulse; the Multi sensor's
        ''' kV, dose, rate, HVL and filtration; and the mA current and current rate. Dose per mAs is
        ''' taken from the ion chamber here, while the clamp variants further down take it from
        ''' Multi.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICClampAndDapCheckFluro() As ViewingProfile
            ' A Guid is parsed from AutomaticProfileGuid on each call, so every profile built in
            ' this file carries the same name and Guid value. If that text were not in a valid
            ' Guid format, the constructor would throw before any items were added.
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            ' Runs before the With block, so the triples below are added to Items after whatever
            ' AddBasicDigitizerItems has already put there.
            AddBasicDigitizerItems(viewingProfileData)
            With viewingProfileData.Items
                ' The DAPCheckPlus area product and rate, followed by the digitizer pulse total,
                ' come first in the appended items of all six profiles.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' Dose appears again further down under Sensors.Multi. The sensor part of the
                ' triple is what keeps the two readings apart.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' In this profile, dose per mAs is bound to the IonChamber sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                ' UserComment is bound to Sensors.Null rather than to a measuring sensor, and it
                ' is the last entry in every profile here.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            ' A new ViewingProfileData is built on each call, so two returned profiles never share
            ' one item list.
            Return New ViewingProfile(viewingProfileData)
        End Function


        ''' <summary>
        ''' Profile for the Agms, DAP chamber and dose diode combination, with fifteen triples. It
        ''' adds the DAPChamber area product and rate beside the DAPCheckPlus ones, the Multi kV,
        ''' dose, rate, HVL and filtration, and the diode's dose, rate and DoseRatioDDByAgms. It has
        ''' no mA, current rate or per-mAs items.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapDDAndDapCheckFluro() As ViewingProfile
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(viewingProfileData)
            With viewingProfileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' DoseAreaProduct is listed twice, once for DAPCheckPlus and once for DAPChamber,
                ' because each sensor pairing is its own identifier.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                ' The ratio item is attributed to the DoseDiode sensor, not to Multi.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(viewingProfileData)
        End Function


        ''' <summary>
        ''' Profile for the Agms, DAP chamber and clamp combination, with fifteen triples. It
        ''' matches the first method except that the DAPChamber area product and rate take the place
        ''' of the ion chamber dose, rate and dose per pulse.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapClampAndDapCheckFluro() As ViewingProfile
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(viewingProfileData)
            With viewingProfileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' Without an ion chamber in this combination, dose per mAs is bound to the Multi
                ' sensor instead.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(viewingProfileData)
        End Function


        ''' <summary>
        ''' Profile for the Agms, dose diode and clamp combination, with sixteen triples. Its
        ''' ordering differs from the others: PulseRate follows the Multi dose rate, and the diode
        ''' items sit between that rate and HVL.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDDClampAndDapCheckFluro() As ViewingProfile
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(viewingProfileData)
            With viewingProfileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                ' PulseRate comes after the Multi readings here rather than just before them as in
                ' the other Agms profiles, so any change to this order changes only this profile.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                ' The mA current and current rate appear here, as in every clamp combination in
                ' this file.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' As in the DAP clamp profile, dose per mAs is bound to Multi.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(viewingProfileData)
        End Function


        ''' <summary>
        ''' Profile for the ion chamber, dose diode and clamp combination, with fifteen triples. It
        ''' contains no Multi items at all, so it has no kV, HVL or filtration entry.
        ''' </summary>
        Protected Overrides Function ProfileForICDDClampAndDapCheckFluro() As ViewingProfile
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(viewingProfileData)
            With viewingProfileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                ' Dose per pulse is listed for both the ion chamber and the diode.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                ' DosePermAs appears twice in this profile: once from DoseDiode here and once from
                ' IonChamber near the end.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(viewingProfileData)
        End Function

        ''' <summary>
        ''' Profile for the DAP chamber, dose diode and clamp combination, with fourteen triples,
        ''' the fewest in this file. Like the previous profile it has no Multi items, and it pairs
        ''' the DAPChamber area product and rate with the diode's dose, rate, dose per pulse and
        ''' dose per mAs.
        ''' </summary>
        Protected Overrides Function ProfileForDapDDClampAndDapCheckFluro() As ViewingProfile
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(viewingProfileData)
            With viewingProfileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' This is the only profile here that lists DoseAreaProductPermAs, bound to
                ' DAPChamber. Its dose per mAs comes only from the diode.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAs, Sensors.DAPChamber, DeviceType))
                ' The user comment closes the list here too.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With
            Return New ViewingProfile(viewingProfileData)
        End Function

    End Class
End Namespace
