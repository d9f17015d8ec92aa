' Builds the fixed column layouts used for fluoroscopy setups that pair a DAPCheckPlus sensor with
' a DLP chamber, one method per combination of an Agms multi-sensor, a dose diode and an mA clamp.
' Every method follows the same steps: create a ViewingProfileData under the shared automatic name
' and GUID, let AddBasicDigitizerItems seed it, append (item type, sensor, DeviceType) triples in
' display order, and wrap the result in a ViewingProfile. Each method builds a new profile, so the
' methods do not depend on each other or on call order.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
Partial Public Class ListViewProfileMapper
    Inherits ProfileMapper

    ''' <summary>
    ''' Agms + DLP + DAPCheck layout: after the basic items it appends 12 triples, with HVL, kV,
    ''' dose, dose rate and dose per pulse all read from the Multi sensor.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDLPAndDAPCheckFluro() As ViewingProfile
        ' All seven methods use the same AutomaticProfileName and AutomaticProfileGuid, so the
        ' profiles they return share one name and identifier and differ only in their item lists.
        Dim profile = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        ' The basic digitizer items are added before anything else, so they come ahead of every
        ' triple appended below.
        AddBasicDigitizerItems(profile)
        ' The local holds profile.Items itself, so each Add below changes the profile that is
        ' wrapped at the end.
        Dim items As Collection(Of MeasurementItemIdentifierTriple) = profile.Items

        ' Every method starts its own list with the DAPCheckPlus DAP and DAP-rate pair, followed
        ' (here or after the pulse count) by the DLPChamber DLP pair.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
        ' The Multi sensor supplies the beam-quality and dose columns when the setup includes the
        ' Agms device.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
        ' Pulse count and pulse rate come from the Digitizer sensor, not from the dose sensors
        ' listed around them.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
        ' The per-pulse item uses the same sensor as the dose it is based on; here that is Multi,
        ' and in the dose-diode layout it is DoseDiode.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
        ' Every method appends UserComment last, with Sensors.Null because the comment is not a
        ' sensor reading.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

        ' The wrapper is built only after the list is complete, so the item order at this point is
        ' the order the profile keeps.
        Return New ViewingProfile(profile)
    End Function

    ''' <summary>
    ''' DLP + dose diode + DAPCheck layout: 11 triples, where the dose and dose rate come from
    ''' DoseDiode because no Multi sensor is present.
    ''' </summary>
    Protected Overrides Function ProfileForDLPDDAndDAPCheckFluro() As ViewingProfile
        Dim profile = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        AddBasicDigitizerItems(profile)
        Dim items As Collection(Of MeasurementItemIdentifierTriple) = profile.Items

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
        ' With no Multi sensor, the DoseDiode pair holds the dose columns that the Agms layouts
        ' fill from Multi.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
        ' Of all seven layouts, this is the only one with a DAP-per-pulse item.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
        ' DosePerPulse is tied to DoseDiode, matching the dose source chosen above.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

        Return New ViewingProfile(profile)
    End Function

    ''' <summary>
    ''' DLP clamp + DAPCheck layout: 10 triples, with no dose-sensor columns; the mA clamp supplies
    ''' the current values instead.
    ''' </summary>
    Protected Overrides Function ProfileForDLPClampAndDAPCheckFluro() As ViewingProfile
        Dim profile = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        AddBasicDigitizerItems(profile)
        Dim items As Collection(Of MeasurementItemIdentifierTriple) = profile.Items

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
        ' Current and its rate come from the mA sensor; both are added only in the layouts whose
        ' names include Clamp.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
        ' The per-pulse item here is based on the DLPChamber because this layout has no dose
        ' sensor to base it on.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

        Return New ViewingProfile(profile)
    End Function

    ''' <summary>
    ''' Agms + DLP + dose diode + DAPCheck layout: 15 triples. Unlike the first three methods,
    ''' TotalPulseCount sits between the DAP and DLP pairs and PulseRate follows the DLP pair, so
    ''' the column order differs even for shared items.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDLPDDAndDAPCheckFluro() As ViewingProfile
        Dim profile = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        AddBasicDigitizerItems(profile)
        Dim items As Collection(Of MeasurementItemIdentifierTriple) = profile.Items

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
        ' The pulse count is placed directly after the DAP pair, so any change to column order
        ' must be made in each method separately.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        ' Dose and DoseRate appear a second time; the triples are still distinct because the
        ' sensor differs (DoseDiode here, Multi above).
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
        ' The ratio item is tied to DoseDiode and appears only in this layout, the one with both
        ' the diode and the Agms sensor but no clamp.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, DeviceType))
        ' Filtration from Multi is added only in the two Agms layouts that have either the diode
        ' or the clamp, not both.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        Return New ViewingProfile(profile)
    End Function

    ''' <summary>
    ''' Agms + DLP clamp + DAPCheck layout: 15 triples, keeping the Agms column order from the
    ''' previous method and replacing the diode columns with mA current items.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDLPClampAndDAPCheckFluro() As ViewingProfile
        Dim profile = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        AddBasicDigitizerItems(profile)
        Dim items As Collection(Of MeasurementItemIdentifierTriple) = profile.Items

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        ' The clamp pair follows the Multi columns, so the dose-per-mAs item below can use values
        ' from both.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
        ' DosePermAs is tied to Multi here, while the diode-and-clamp layout without Agms ties it
        ' to DoseDiode.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        Return New ViewingProfile(profile)
    End Function

    ''' <summary>
    ''' DLP + dose diode + clamp + DAPCheck layout: 14 triples with no Multi items, so every
    ''' dose-derived value comes from DoseDiode or the DLPChamber.
    ''' </summary>
    Protected Overrides Function ProfileForDLPDDClampAndDAPCheckFluro() As ViewingProfile
        Dim profile = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        AddBasicDigitizerItems(profile)
        Dim items As Collection(Of MeasurementItemIdentifierTriple) = profile.Items

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
        ' Without Agms, the dose pair and both derived dose items come from DoseDiode.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
        ' Dose per mAs is placed before the Current pair it relates to; the order is the display
        ' order only.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
        ' Of all seven layouts, this is the only one with a DLP-per-mAs item.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPermAs, Sensors.DLPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))

        Return New ViewingProfile(profile)
    End Function

    ''' <summary>
    ''' Agms + DLP + dose diode + clamp + DAPCheck layout: 15 triples. It combines the Multi and
    ''' DoseDiode dose columns with the mA pair but adds no ratio, per-pulse, per-mAs or filtration
    ''' items.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDLPDDClampAndDAPCheckFluro() As ViewingProfile
        Dim profile = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        AddBasicDigitizerItems(profile)
        Dim items As Collection(Of MeasurementItemIdentifierTriple) = profile.Items

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        ' As in the Agms and diode layout, the second Dose and DoseRate pair differs from the
        ' Multi pair only by its DoseDiode sensor.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
        ' UserComment stays the final item, matching every other layout in this class.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        Return New ViewingProfile(profile)
    End Function

End Class
End Namespace
