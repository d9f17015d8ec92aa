Imports System.Collections.ObjectModel
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles
    Partial Public Class ListViewProfileMapper
        Inherits ProfileMapper

        ''' <summary>
        ''' This builds the list for the DLP chamber and Dynalyzer on top of the basic digitizer
        ''' items, for non-fluoroscopic exposures. Every method builds a fresh ViewingProfileData,
        ''' so no two calls share an item list.
        ''' </summary>
        Protected Overrides Function ProfileForDLPAndDynalyzer() As ViewingProfile
            ' All eight variants in this file use the same AutomaticProfileName and
            ' AutomaticProfileGuid as the DAPCheck profiles. The name and GUID of a returned
            ' profile therefore do not show which sensor set built it; only the item list does.
            Dim automaticProfile = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            ' This runs before the Adds below, so the basic digitizer items always lead the list.
            ' The items here are appended after them in the order written.
            AddBasicDigitizerItems(automaticProfile)

            ' Each triple pairs a reading with the sensor that supplies it and this mapper's
            ' DeviceType.
            With automaticProfile.Items
                ' The first six Adds (the three Dynalyzer kV items, FullWidthHalfMax and the DLP
                ' pair) open the list in the same order in all eight variants. A change to this
                ' prefix has to be repeated in every method to keep the lists aligned. This
                ' variant adds eight items in total after the basic set.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                ' FullWidthHalfMax is tied to Digitizer rather than Dynalyzer, even though it sits
                ' among the kV items. Changing its sensor would make it a different triple.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                ' With no fluoroscopic or clamp items, TotalPulseCount comes straight after the
                ' DLP pair. That gives the six shared items, this count and the comment: basic
                ' items plus 8.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' The comment is bound to Sensors.Null because no sensor produces it. Every
                ' variant adds it last.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            ' The profile is returned only after all items are added, so callers always see the
            ' complete list for this sensor set.
            Return New ViewingProfile(automaticProfile)
        End Function

        ''' <summary>
        ''' This is the fluoroscopic variant. It adds the per-pulse DLP and the pulse rate to the
        ''' non-fluoroscopic list.
        ''' </summary>
        Protected Overrides Function ProfileForDLPAndDynalyzerFluro() As ViewingProfile
            ' Ten items follow. The list is the non-fluoroscopic eight with
            ' DoseLengthProductPerPulse and PulseRate inserted between DoseLengthProductRate and
            ' TotalPulseCount.
            Dim automaticProfile = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(automaticProfile)

            ' With evaluates automaticProfile.Items once, so every .Add inside the block targets
            ' that one collection.
            With automaticProfile.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                ' The per-pulse DLP is tied to DLPChamber like the other DLP items, while
                ' PulseRate on the next line comes from Digitizer. All four fluoroscopic variants
                ' place the per-pulse DLP directly after DoseLengthProductRate.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(automaticProfile)
        End Function

        ''' <summary>
        ''' This is the clamp variant. Current and CurrentRate come from the mA sensor.
        ''' </summary>
        Protected Overrides Function ProfileForDLPClampAndDynalyzer() As ViewingProfile
            ' Ten items follow. The list is the non-fluoroscopic eight with the mA Current and
            ' CurrentRate inserted after TotalPulseCount, just before the comment.
            Dim automaticProfile = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(automaticProfile)

            With automaticProfile.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(automaticProfile)
        End Function

        ''' <summary>
        ''' This is the fluoroscopic clamp variant: the clamp list plus the per-pulse DLP and the
        ''' pulse rate.
        ''' </summary>
        Protected Overrides Function ProfileForDLPClampAndDynalyzerFluro() As ViewingProfile
            ' Twelve items follow. The list is the fluoroscopic ten with the mA pair inserted
            ' after TotalPulseCount.
            Dim automaticProfile = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(automaticProfile)

            With automaticProfile.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' The current items follow the pulse items here, just as in
                ' ProfileForDLPClampAndDynalyzer. The two clamp variants therefore differ only by
                ' the per-pulse DLP and PulseRate.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(automaticProfile)
        End Function

        ''' <summary>
        ''' This is the dose-diode variant. Dose and DoseRate come from the dose diode.
        ''' </summary>
        Protected Overrides Function ProfileForDLPDDAndDynalyzer() As ViewingProfile
            ' Ten items follow. The list is the non-fluoroscopic eight with Dose and DoseRate from
            ' DoseDiode added after TotalPulseCount. In this file kV always comes from Dynalyzer
            ' and any Dose item always comes from DoseDiode.
            Dim automaticProfile = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(automaticProfile)

            With automaticProfile.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(automaticProfile)
        End Function

        ''' <summary>
        ''' This is the fluoroscopic dose-diode variant. It adds the per-pulse DLP, the pulse rate
        ''' and DosePerPulse.
        ''' </summary>
        Protected Overrides Function ProfileForDLPDDAndDynalyzerFluro() As ViewingProfile
            ' Thirteen items follow. The list is the ten of ProfileForDLPDDAndDynalyzer plus the
            ' per-pulse DLP and PulseRate after the DLP pair, and DosePerPulse after DoseRate.
            Dim automaticProfile = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(automaticProfile)

            With automaticProfile.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                ' DosePerPulse is tied to DoseDiode. It appears only in the two fluoroscopic
                ' variants that include the dose diode.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(automaticProfile)
        End Function

        ''' <summary>
        ''' With both the dose diode and the clamp fitted, DosePermAs is added. It appears only in
        ''' the two variants that have both sensors.
        ''' </summary>
        Protected Overrides Function ProfileForDLPDDClampAndDynalyzer() As ViewingProfile
            ' Thirteen items follow. Unlike ProfileForDLPDDAndDynalyzer, the DoseDiode group
            ' (Dose, DoseRate, DosePermAs) and the mA pair both come before TotalPulseCount.
            Dim automaticProfile = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(automaticProfile)

            With automaticProfile.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                ' DosePermAs is tied to DoseDiode, the sensor of the dose items just before it. In
                ' both variants that list it, it directly follows DoseRate.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' Here TotalPulseCount follows the current items, unlike the variants without both
                ' sensors, where it comes straight after the DLP items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(automaticProfile)
        End Function

        ''' <summary>
        ''' This is the fullest list. It holds every item the other variants use, 16 in all,
        ''' including the comment, after the basic digitizer items.
        ''' </summary>
        Protected Overrides Function ProfileForDLPDDClampAndDynalyzerFluro() As ViewingProfile
            Dim automaticProfile = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(automaticProfile)

            ' The order is the ProfileForDLPDDClampAndDynalyzer order with three insertions:
            ' DoseLengthProductPerPulse after the DLP pair, DosePerPulse after DosePermAs, and
            ' PulseRate before TotalPulseCount.
            With automaticProfile.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
                ' DosePerPulse sits between DosePermAs and the current items here. In
                ' ProfileForDLPDDAndDynalyzerFluro, which has no DosePermAs, it follows DoseRate
                ' directly.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' PulseRate and TotalPulseCount come after the current items here. The other
                ' fluoroscopic variants put PulseRate straight after the per-pulse DLP.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
            End With

            Return New ViewingProfile(automaticProfile)
        End Function
    End Class
End Namespace
