' Builds the automatic viewing profiles for sensor combinations that include a DAPCheckPlus
' reading, with one overriding function per combination. Each function creates a
' ViewingProfileData under the shared automatic name and GUID and lets AddBasicDigitizerItems seed
' it. It then appends a fixed run of MeasurementItemIdentifierTriple entries and wraps the result
' in a new ViewingProfile. A triple pairs an item type with a sensor and the mapper's DeviceType,
' so one item type, such as Dose, can appear once per sensor. Each function's appended run opens
' with DAP and DAP rate on DAPCheckPlus and closes with UserComment on Sensors.Null.
Imports System.Collections.ObjectModel
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Profiles

Namespace CommonTypes.Profiles
    Partial Public Class ListViewProfileMapper
        Inherits ProfileMapper


#Region "Automatic profile support"

        ''' <summary>
        ''' Adds 11 triples after the basic digitizer items: DAP and DAP rate from both DAPCheckPlus
        ''' and DAPChamber, the Multi group, mA current, dose per mAs and the user comment. If
        ''' AddBasicDigitizerItems has put in n entries, the list ends with n + 11 items, and
        ''' UserComment sits at index n + 10.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapClampAndDapCheck() As ViewingProfile
            ' Every function here uses the same automatic name and a Guid built from
            ' AutomaticProfileGuid, so all eight profiles share one name and identity and differ
            ' only in their items.
            Dim dat As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(dat)

            ' Add appends, so these entries follow whatever AddBasicDigitizerItems put in first.
            ' Collection(Of T) does not reject duplicates, so re-adding a triple gives two entries.
            With dat.Items
                ' The DAPCheckPlus pair opens the appended run in every function of this file,
                ' ahead of any other sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                ' These two triples differ from the pair above only in their sensor, so they stay
                ' as separate entries rather than replacing those.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

                ' Dose per mAs comes from Multi here, while the DD-clamp variants take it from
                ' DoseDiode or IonChamber.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))

                ' UserComment has no measuring sensor, so Sensors.Null fills that slot. Every
                ' function ends its list with this entry.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            ' Each call returns a profile over newly built data, so callers get a separate
            ' instance every time.
            Return New ViewingProfile(dat)
        End Function

        ''' <summary>
        ''' Adds twelve triples: DAPCheckPlus DAP, the Multi group, DoseDiode dose and rate, the
        ''' digitizer pulse count, mA current, dose per mAs on DoseDiode and the user comment.
        ''' Unlike the first function, it adds no DAPChamber pair.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDDClampAndDapCheck() As ViewingProfile
            Dim dat As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(dat)

            With dat.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

                ' Dose is listed a second time here, on DoseDiode after Multi. The two triples are
                ' distinct because their sensors differ.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                ' The pulse count is read from the Digitizer sensor, not from the diode it sits
                ' beside in the list.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

                ' In this combination, dose per mAs follows the diode rather than Multi.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(dat)
        End Function

        ''' <summary>
        ''' Adds twelve triples: DAPCheckPlus DAP, the IonChamber and DoseDiode dose groups, mA
        ''' current, pulse count and the user comment. No Multi items are added.
        ''' </summary>
        Protected Overrides Function ProfileForICDDClampAndDapCheck() As ViewingProfile
            Dim dat As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(dat)

            With dat.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                ' IonChamber and DoseDiode each get the same three item types, dose, rate and dose
                ' per mAs, in the same order.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

                ' Here the pulse count comes after the mA pair, whereas AgmsDDClamp lists it
                ' before. Order in the list is exactly the order of these calls.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(dat)
        End Function

        ''' <summary>
        ''' Adds eleven triples: both DAP sources, the DoseDiode group, mA current, pulse count and
        ''' the user comment, with neither Multi nor IonChamber items.
        ''' </summary>
        Protected Overrides Function ProfileForDapDDClampAndDapCheck() As ViewingProfile
            Dim dat As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(dat)

            With dat.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(dat)
        End Function

        ''' <summary>
        ''' The largest set in this file at fifteen triples: DAPCheckPlus DAP plus the IonChamber,
        ''' DoseDiode and Multi groups, mA current, pulse count and the user comment. With n seeded
        ''' entries, the profile holds n + 15 items.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICDDClampAndDapCheck() As ViewingProfile
            Dim dat As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(dat)

            With dat.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))

                ' Here the Multi group follows both dose groups, the reverse of AgmsDDClamp, where
                ' it comes before the diode items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(dat)
        End Function

        ''' <summary>
        ''' Adds fourteen triples: both DAP sources, the DoseDiode group, the Multi group, mA
        ''' current, pulse count and the user comment.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapDDClampAndDapCheck() As ViewingProfile
            Dim dat As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(dat)

            With dat.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                ' Instead of dose per mAs, the third diode item is DoseRatioDDByAgms, filed under
                ' DoseDiode.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(dat)
        End Function

        ''' <summary>
        ''' Adds twelve triples. It drops the mA pair and instead adds per-pulse and pulse-rate
        ''' items, alongside a wider Multi group.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsAndDapCheckFluro() As ViewingProfile
            Dim dat As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(dat)

            With dat.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                ' DoseRate and Filtration join the Multi group only in this function.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))

                ' The per-pulse items mix sensors: DAP per pulse from DAPCheckPlus, dose per pulse
                ' from Multi, and count and rate from the Digitizer.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(dat)
        End Function

        ''' <summary>
        ''' Adds nine triples, the fewest in this file: DAPCheckPlus DAP, IonChamber dose, rate and
        ''' per-pulse dose, Digitizer count and rate, IonChamber temperature and the user comment.
        ''' No mA items are added.
        ''' </summary>
        Protected Overrides Function ProfileForICAndDapCheckFluro() As ViewingProfile
            Dim dat As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(dat)

            With dat.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))

                ' Temperature appears in no other function of this file and is read from the
                ' IonChamber.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.IonChamber, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(dat)
        End Function


#End Region

    End Class
End Namespace
