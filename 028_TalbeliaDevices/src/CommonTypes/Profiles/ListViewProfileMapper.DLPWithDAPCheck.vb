Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions


Namespace CommonTypes.Profiles
    Partial Public Class ListViewProfileMapper
        Inherits ProfileMapper

        ''' <summary>
        ''' In this combination the Multi sensor supplies kV, dose, HVL and dose rate. There are no
        ''' DoseDiode items, so Dose and DoseRate are listed only under Multi.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPAndDAPCheck() As ViewingProfile
            ' Every profile in this class is created with the same AutomaticProfileName and
            ' AutomaticProfileGuid. Profiles for different sensor combinations therefore share one
            ' name and one identifier and differ only in their item lists. Code that compares
            ' profiles by name or GUID alone cannot tell these combinations apart.
            Dim data As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            ' AddBasicDigitizerItems runs first and Collection.Add appends, so its items always
            ' precede the sensor items added below. Each call builds a fresh ViewingProfileData,
            ' so no state is shared between profiles or between repeated calls.
            AddBasicDigitizerItems(data)
            ' Items is read after AddBasicDigitizerItems has filled it, so the Adds below extend
            ' that same collection. Nine items follow: two from DLPChamber, two from DAPCheckPlus,
            ' four from Multi and the comment. The profile holds the basic digitizer items plus 9.
            Dim items = data.Items
            ' The DLP pair is added before the DAP pair here. Every other profile in this file
            ' that has DAP items adds the DAP pair first, so the two orders give different lists.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
            ' Multi is the only source of KVAverage and HVL in this file. The profiles without
            ' Multi items (DLPDD, DLPClamp, DLPDDClamp and Fluro) list neither reading.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            ' UserComment uses Sensors.Null because it is not read from any sensor. Every profile
            ' here adds it last.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' There are no Multi items here, so kV and HVL are not shown. Dose and DoseRate come from
        ''' DoseDiode instead.
        ''' </summary>
        Protected Overrides Function ProfileForDLPDDAndDAPCheck() As ViewingProfile
            Dim data As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(data)

            ' Eight items follow: the DAP pair, the DLP pair, the DoseDiode pair, TotalPulseCount
            ' and the comment.
            Dim items = data.Items
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            ' Dose and DoseRate use the same ItemTypes as the Multi entries in
            ' ProfileForAgmsDLPAndDAPCheck. Only the sensor in the triple differs, so the same
            ' readings are taken from a different source.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            ' TotalPulseCount comes from Digitizer. It is listed only in the profiles whose name
            ' includes DD, and in the Fluro one.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Seven items follow the basic digitizer set: the DAP pair, the DLP pair, the two mA
        ''' current items and the comment. This profile has no DoseDiode or Multi entries, so it
        ''' lists no Dose, DoseRate, kV or HVL. It also has no TotalPulseCount, which makes it the
        ''' shortest list in this file.
        ''' </summary>
        Protected Overrides Function ProfileForDLPClampAndDAPCheck() As ViewingProfile
            Dim profile_data As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(profile_data)

            Dim items = profile_data.Items
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            ' Current and CurrentRate come from the mA sensor. They appear only in profiles whose
            ' name includes Clamp.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            ' In every profile here that lists Current, CurrentRate comes directly after it, and
            ' both are tied to the mA sensor.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            Return New ViewingProfile(profile_data)
        End Function

        ''' <summary>
        ''' The name must match the overridable member in ProfileMapper exactly, because Overrides
        ''' binds by name and signature. This is the only profile with no DAPCheckPlus items.
        ''' </summary>
        Protected Overrides Function ProfileForAmgsDLPDDAndClamp() As ViewingProfile
            Dim profile_data As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(profile_data)

            ' Twelve items follow: the DLP pair, the DoseDiode pair, TotalPulseCount, three Multi
            ' items, the mA pair, DosePermAs and the comment. With no DAPCheckPlus entries, DLP is
            ' the only product reading in this list.
            Dim items = profile_data.Items
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            ' Dose and DoseRate both come from DoseDiode. Multi below adds only a second Dose, so
            ' this list has two Dose entries but only one DoseRate.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            ' Multi contributes KVAverage, Dose and HVL here but no DoseRate.
            ' ProfileForAgmsDLPAndDAPCheck, by contrast, lists a DoseRate from Multi.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            ' Dose is added twice, once for DoseDiode and once for Multi. The sensor in each
            ' triple is what tells the two entries apart.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' Each profile ties DosePermAs to a dose sensor it holds: DoseDiode here, Multi and
            ' DoseDiode in two later profiles.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            Return New ViewingProfile(profile_data)
        End Function

        ''' <summary>
        ''' Eleven items follow. The list is ProfileForDLPDDAndDAPCheck's eight with the three Multi
        ''' items KVAverage, Dose and HVL inserted between TotalPulseCount and the comment.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDDAndDAPCheck() As ViewingProfile
            Dim data As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(data)

            Dim items = data.Items
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            ' This list has two entries with ItemTypes.Dose, one from DoseDiode and one from
            ' Multi. Anything that selects entries by item type alone will match both.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Eleven items follow. The list is ProfileForDLPClampAndDAPCheck's seven, plus the Multi
        ''' items KVAverage, Dose and HVL placed before the mA pair, plus a DosePermAs tied to Multi
        ''' just before the comment. There is no TotalPulseCount here.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPClampAndDAPCheck() As ViewingProfile
            Dim data As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))


            AddBasicDigitizerItems(data)

            Dim items = data.Items
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            ' Multi supplies Dose here, but this profile lists no DoseRate from any sensor.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' Here DosePermAs is attached to Multi. This profile has no DoseDiode items.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Eleven items follow. DosePermAs comes directly after the DoseDiode pair and before the
        ''' mA pair. TotalPulseCount comes after the current items, whereas
        ''' ProfileForDLPDDAndDAPCheck places it right after the dose items.
        ''' </summary>
        Protected Overrides Function ProfileForDLPDDClampAndDAPCheck() As ViewingProfile
            Dim data As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            AddBasicDigitizerItems(data)

            Dim items = data.Items
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            ' Here DosePermAs is attached to DoseDiode, since this profile has no Multi items.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' TotalPulseCount is the last reading before the comment in this list.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' This profile holds the most items, combining the DoseDiode, Multi, mA, DAPCheckPlus,
        ''' DLPChamber and Digitizer entries.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDDClampAndDAPCheck() As ViewingProfile
            ' Fourteen items follow: the DAP and DLP pairs, the DoseDiode pair and the ratio,
            ' three Multi items, the mA pair, TotalPulseCount and the comment. Although this list
            ' has both DoseDiode and mA items, it has no DosePermAs entry.
            Dim data As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))


            AddBasicDigitizerItems(data)

            Dim items = data.Items
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            ' DoseRatioDDByAgms appears only in this profile and is attached to DoseDiode.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            ' As in ProfileForAgmsDLPDDAndDAPCheck, ItemTypes.Dose appears twice, and the two
            ' entries are told apart only by DoseDiode and Multi.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' TotalPulseCount follows the current items, in the same position as in
            ' ProfileForDLPDDClampAndDAPCheck.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' This is the only profile with PulseRate and DoseAreaProductPerPulse. It has no
        ''' DoseDiode, Multi or mA items, only DAP, DLP and digitizer pulse readings.
        ''' </summary>
        Protected Overrides Function ProfileForDLPAndDAPCheckFluro() As ViewingProfile

            Dim data As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            AddBasicDigitizerItems(data)

            ' Eight items follow: the DAP and DLP pairs, two Digitizer pulse items, a per-pulse
            ' DAP reading and the comment.
            Dim items = data.Items
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            ' PulseRate is tied to Digitizer, the same sensor as TotalPulseCount.
            ' DoseAreaProductPerPulse comes after both and is tied to DAPCheckPlus, the sensor of
            ' the other DAP items.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus, DeviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

            Return New ViewingProfile(data)
        End Function


    End Class
End Namespace
