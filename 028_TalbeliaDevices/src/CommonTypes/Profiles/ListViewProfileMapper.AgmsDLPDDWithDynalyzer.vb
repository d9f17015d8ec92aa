' Builds the automatic viewing profiles for device combinations that pair the DLP/DD setups with a
' Dynalyzer, in plain, fluoro, mammo and clamp variants, and routes several other fluoro and mammo
' variants to shared builders. Each builder creates a ViewingProfileData under the same automatic
' name and GUID. It then calls AddBasicDigitizerItems to seed the index, start time and duration
' entries. After that it appends MeasurementItemIdentifierTriple entries, each pairing an item
' type and a sensor with this mapper's DeviceType, and wraps the result in a ViewingProfile. The
' variants differ only in which triples they add.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
    Partial Public Class ListViewProfileMapper
        Inherits ProfileMapper

        '## IMPORTANT ##
        'Please do not change guid!  Doing so will cause an automatic profile to be added in
        ' addition to the automatic profile the user has come to know and rely on 


        Protected Overrides Function ProfileForAgmsDLPDDAndDynalyzerFluro() As ViewingProfile
            ' Every builder in this file passes the same AutomaticProfileName and
            ' AutomaticProfileGuid, so whichever device combination selects a builder, the
            ' resulting profile carries one shared identity.
            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            ' The seeding call comes before the With block, so the index, start time and duration
            ' entries are added ahead of every sensor-specific item.
            AddBasicDigitizerItems(profileData)

            With profileData.Items

                ' The kV readings (average, peak and KVPPV) are taken from the Dynalyzer sensor,
                ' while FullWidthHalfMax is taken from the Digitizer.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

                ' Only the fluoro builders add DoseLengthProductPerPulse; the mammo and plain
                ' clamp builders stop at DLP and DLP rate.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))

                ' This fluoro builder adds both PulseRate and TotalPulseCount; the mammo and plain
                ' clamp builders add only TotalPulseCount.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                ' The DoseDiode block here holds dose, dose rate and dose per pulse, with no
                ' DosePermAs because this combination adds no mA sensor items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))

                ' KVAverage and Dose appear again under Sensors.Multi. The triple includes the
                ' sensor, so these are separate entries from the Dynalyzer and DoseDiode ones and
                ' not duplicates. Removing one sensor's entry leaves the other in place.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

                ' UserComment is paired with Sensors.Null because it belongs to no measuring
                ' sensor. It is the last item added in every builder in this file. Counting the
                ' three seeded entries, this fluoro profile holds 3 + 17 = 20 items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            End With

            ' The builder adds nothing to the data after it is wrapped; the ViewingProfile is
            ' created from the filled ViewingProfileData.
            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' Compared with the fluoro builder above, this one drops DoseLengthProductPerPulse,
        ''' PulseRate and both DosePerPulse entries. It adds Filtration, TubeAnode and TubeFilter
        ''' from Sensors.Multi, which gives 3 + 16 = 19 items.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDDAndDynalyzerMammo() As ViewingProfile

            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(profileData)

            With profileData.Items

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))


                ' TotalPulseCount stays even though PulseRate is left out of this variant.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))


                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

                ' These three Multi items appear only in the two mammo builders in this file.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType))


                ' The comment item is still added last, after the tube items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' The clamp variant differs from the non-clamp ones by adding DosePermAs on the DoseDiode
        ''' and Current and CurrentRate on the mA sensor. It has no per-pulse items and no
        ''' PulseRate, for a total of 3 + 16 = 19 items.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDDClampAndDynalyzer() As ViewingProfile
            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(profileData)

            With profileData.Items

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))


                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                ' DosePermAs is added only in the three clamp builders, which are also the only
                ' builders here that add mA sensor items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

                ' Current and CurrentRate come from Sensors.mA and are added in every clamp
                ' builder in this file.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

                ' In the clamp builders TotalPulseCount is added after the mA items, whereas the
                ' non-clamp builders add it before the dose items. Keep this in mind if item order
                ' matters to a consumer.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' This builder combines the clamp items with the fluoro per-pulse items: DLP per pulse,
        ''' DosePerPulse on both DoseDiode and Multi, and PulseRate, alongside DosePermAs and the mA
        ''' pair. That gives 3 + 20 = 23 items, the largest profile here.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDDClampAndDynalyzerFluro() As ViewingProfile
            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(profileData)

            With profileData.Items

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

                ' PulseRate and TotalPulseCount come after the mA items here, matching where the
                ' other clamp builders place TotalPulseCount.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' This builder takes the clamp items and adds the mammo tube items (Filtration, TubeAnode,
        ''' TubeFilter) from Multi, with no per-pulse entries, for 3 + 19 = 22 items.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDDClampAndDynalyzerMammo() As ViewingProfile
            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(profileData)

            With profileData.Items

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))


                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType))


                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' This override builds nothing itself and returns whatever ProfileForAmgsDLPDDAndClamp
        ''' produces. The mammo override below does the same, so both variants of this combination
        ''' share one item list, and editing that method changes both.
        ''' </summary>
        Protected Overrides Function ProfileForAmgsDLPDDAndClampFluro() As ViewingProfile
            Return ProfileForAmgsDLPDDAndClamp()
        End Function

        ''' <summary>
        ''' The fluoro variant of the DLPDD clamp combination returns the result of
        ''' ProfileForDLPDDClamp, so it has exactly that method's items.
        ''' </summary>
        Protected Overrides Function ProfileForDLPDDClampFluro() As ViewingProfile
            Return ProfileForDLPDDClamp()
        End Function

        Protected Overrides Function ProfileForAmgsDLPDDAndClampMammo() As ViewingProfile
            Return ProfileForAmgsDLPDDAndClamp()
        End Function

        ''' <summary>
        ''' Each DAPCheck mammo override below delegates to its matching builder without the mammo
        ''' suffix. Unlike the Dynalyzer mammo builders, none of them adds tube or filtration items
        ''' of its own.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPAndDAPCheckMammo() As ViewingProfile
            Return ProfileForAgmsDLPAndDAPCheck()
        End Function

        Protected Overrides Function ProfileForAgmsDLPDDAndDAPCheckMammo() As ViewingProfile
            Return ProfileForAgmsDLPDDAndDAPCheck()
        End Function

        Protected Overrides Function ProfileForAgmsDLPClampAndDAPCheckMammo() As ViewingProfile
            Return ProfileForAgmsDLPClampAndDAPCheck()
        End Function

        Protected Overrides Function ProfileForAgmsDLPDDClampAndDAPCheckMammo() As ViewingProfile
            Return ProfileForAgmsDLPDDClampAndDAPCheck()
        End Function

        ''' <summary>
        ''' This helper adds to the Items collection of the given ViewingProfileData and adds three
        ''' entries at its current end. Each builder calls it once on freshly created data, so these
        ''' entries are always the first three.
        ''' </summary>
        Private Sub AddBasicDigitizerItems(profile As ViewingProfileData)
            With profile.Items
                ' The hierarchical index entry uses the framework's standard item type with an
                ' empty sensor and an empty device type instead of this mapper's DeviceType, so it
                ' is not tied to any Talbelia sensor.
                .Add(New MeasurementItemIdentifierTriple(
                         StandardItemTypes.MeasurementHierarchicalIndex,
                         StandardSensorTypes.EmptySensor,
                         StandardDeviceTypes.Empty))

                ' StartTime and Duration are read from the Digitizer and carry this mapper's
                ' DeviceType, like the other digitizer items added by the builders.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.StartTime, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            End With
        End Sub

    End Class
End Namespace
