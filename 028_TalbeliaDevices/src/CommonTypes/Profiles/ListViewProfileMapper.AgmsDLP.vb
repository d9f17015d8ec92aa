' Builds the fixed viewing profiles for several device configurations, one override per
' configuration. Each override creates a ViewingProfileData under AutomaticProfileName with a Guid
' built from AutomaticProfileGuid. It then lets AddBasicDigitizerItems append the shared items,
' appends its own triples of item type, sensor and the mapper's DeviceType, and wraps the data in
' a new ViewingProfile. Because every override uses the same name and identifier values, the
' profiles differ only in their item lists. Every list ends with the UserComment item on
' Sensors.Null.
Imports Obdedex.MeasurementFramework
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
    Partial Public Class ListViewProfileMapper

        Inherits ProfileMapper


        ''' <summary>
        ''' Adds 20 items after the basic ones, grouped by sensor: Dynalyzer voltage, digitizer
        ''' width, the DAP chamber, the dose diode, the Multi group, mA current and the digitizer
        ''' pulse pair. The mammography override below keeps most of these groups but trims the
        ''' per-pulse readings.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapDDClampAndDynalyzerFluro() As Obdedex.MeasurementFramework.Profiles.ViewingProfile

            ' A new data object is created on each call, but the Guid built here is identical
            ' across all overrides, so these profiles cannot be told apart by name or identifier
            ' alone.
            Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName,
                                                                                           New Guid(AutomaticProfileGuid))

            ' This call must come before the With block so that the basic digitizer items sit
            ' ahead of every item appended below.
            AddBasicDigitizerItems(profileData)

            With profileData.Items

                ' KVAverage is added twice in this list, here for the Dynalyzer and again for
                ' Sensors.Multi; the triples differ by sensor, so they are two separate items
                ' rather than a duplicate.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, Me.DeviceType))

                ' FullWidthHalfMax is read from the digitizer even though it sits between the
                ' Dynalyzer and DAP groups.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, Me.DeviceType))

                ' The DAP chamber supplies the product, its rate and its per-pulse value; only
                ' this override lists all three.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, Me.DeviceType))

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, Me.DeviceType))

                ' Dose and DosePerPulse already appear for the dose diode, so changing a sensor in
                ' this group could turn one of them into a repeated triple.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))

                ' Only Current and CurrentRate are read from the mA sensor here; the DLP clamp
                ' override is the one that also lists CurrentPerPulse.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))

                ' The pulse pair comes last before the comment item here, whereas the DLP clamp
                ' and DD overrides place it right after KiloVoltPeak.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))

                ' UserComment is paired with Sensors.Null rather than a device sensor; each
                ' override appends it as its final item.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))

            End With

            ' The item list must be complete before this point, because nothing is added after the
            ' profile is created.
            Dim profile As New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)

            Return profile

        End Function

        ''' <summary>
        ''' Adds 19 items. Compared with the fluoroscopy version, it drops DoseAreaProductPerPulse,
        ''' both DosePerPulse items and PulseRate. It adds Filtration, TubeAnode and TubeFilter on
        ''' the Multi sensor.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapDDClampAndDynalyzerMammo() As Obdedex.MeasurementFramework.Profiles.ViewingProfile

            Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName,
                                                                                           New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(profileData)

            With profileData.Items

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, Me.DeviceType))

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, Me.DeviceType))

                ' Only DoseAreaProduct and its rate are kept; the per-pulse DAP item of the
                ' fluoroscopy version is absent.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))


                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, Me.DeviceType))

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))

                ' Filtration also appears in three of the DLP overrides, but TubeAnode and
                ' TubeFilter below appear in no other override in this file.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, Me.DeviceType))


                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))

                ' Only the total count is kept from the digitizer pulse pair, since PulseRate is
                ' not listed here.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With

            Dim profile As New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)

            Return profile

        End Function

        ''' <summary>
        ''' Adds 12 items in which each Multi dose reading is followed by its DLP chamber
        ''' counterpart. This pairs Dose with DoseLengthProduct, DoseRate with DoseLengthProductRate
        ''' and DosePerPulse with DoseLengthProductPerPulse.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPFluro() As Obdedex.MeasurementFramework.Profiles.ViewingProfile

            Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(profileData)

            With profileData.Items

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                ' DoseLengthProduct comes from the DLP chamber while the neighbouring dose items
                ' come from Multi; chamber items appear only in the DLP overrides.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))

                ' KVAverage and HVL sit between the dose pair and the rate pair rather than next
                ' to KiloVoltPeak at the top.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, Me.DeviceType))

                ' PulseRate precedes TotalPulseCount here, the reverse of the order used in the
                ' clamp and DD variants.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With

            Dim profile As New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)

            Return profile

        End Function

        ''' <summary>
        ''' Unlike ProfileForAgmsDLPFluro, this adds Filtration and three
        ''' mA items: Current, CurrentRate and CurrentPerPulse. It adds 16 items after the basic
        ''' ones, with the pulse counts placed directly after KiloVoltPeak.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPClampFluro() As Obdedex.MeasurementFramework.Profiles.ViewingProfile

            ' The first eleven items after the basic ones match ProfileForAgmsDLPDDFluro exactly;
            ' the two overrides differ only in what follows Filtration.
            Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName,
                                                                                           New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(profileData)

            With profileData.Items

                ' TotalPulseCount precedes PulseRate here and in the DD variant.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, Me.DeviceType))

                ' HVL separates the Multi dose group from the DLP chamber trio instead of
                ' following KVAverage as it does in ProfileForAgmsDLPFluro.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, Me.DeviceType))

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))

                ' KVAverage is placed after Filtration here, far from KiloVoltPeak, unlike the
                ' other two DLP overrides that list it, where it follows the first dose pair.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))

                ' CurrentPerPulse appears only in this override, so this is the only profile with
                ' all three mA items.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulse, Sensors.mA, Me.DeviceType))

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With

            Dim profile As New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)

            Return profile

        End Function

        ''' <summary>
        ''' Adds 15 items: the same first eleven as the clamp override, then the dose diode's Dose,
        ''' DoseRate and DosePerPulse. These take the place of KVAverage and the mA items, so no
        ''' KVAverage is listed here.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDDFluro() As Obdedex.MeasurementFramework.Profiles.ViewingProfile

            Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName,
                                                                                           New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(profileData)

            With profileData.Items
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, Me.DeviceType))

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))

                ' Dose, DoseRate and DosePerPulse appear twice in this list, on Multi above and on
                ' the dose diode here; the sensor field keeps the triples distinct.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, Me.DeviceType))

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With

            Dim profile As New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)

            Return profile

        End Function

        ''' <summary>
        ''' Adds 11 items, with no per-pulse entries and no PulseRate. It is the only DLP override
        ''' that lists KVPPV, read here from Multi, whereas the DAP overrides take KVPPV from the
        ''' Dynalyzer.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLP() As Obdedex.MeasurementFramework.Profiles.ViewingProfile

            Dim profileData As New Obdedex.MeasurementFramework.Profiles.ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(profileData)

            With profileData.Items

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
                ' KVPPV and Filtration are both read from Multi; Filtration is the last Multi item
                ' before the pulse count.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, Me.DeviceType))
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
                ' TotalPulseCount is kept even though PulseRate is not, the same choice made in
                ' the mammography override.
                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))

                .Add(New Types.MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
            End With

            Dim profile As New Obdedex.MeasurementFramework.Profiles.ViewingProfile(profileData)

            Return profile
        End Function

    End Class

End Namespace
