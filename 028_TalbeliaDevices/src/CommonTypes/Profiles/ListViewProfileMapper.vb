' Builds the list-view viewing profiles for each variant of the device family, with one
' ProfileMapper override per variant. Every override creates a new ViewingProfileData under the
' same name and Guid and first calls AddBasicDigitizerItems on it. It then appends that variant's
' own measurement identifiers, each tagged with the DeviceType held by the base class, and wraps
' the data in a ViewingProfile. The only state the overrides read is DeviceType, so each call
' produces a separate profile object.
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Profiles
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
Partial Public Class ListViewProfileMapper
    Inherits ProfileMapper

    'GUIDs for Automatic spectrum profile
    Private Const AutomaticProfileGuid As String = "BDD3D59D-5317-4B59-B2AE-3CED53519B04"
    ''' <summary>
    ''' All eight overrides use this name together with AutomaticProfileGuid, so profiles built for
    ''' different variants share one name and id and differ only in their item lists.
    ''' </summary>
    Private Const AutomaticProfileName As String = "Automatic Profile"

    ''' <summary>
    ''' Leaves DeviceType as the base parameterless constructor sets it; every triple built below
    ''' reads DeviceType, so profiles made through this constructor carry that value.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The device type given here is what each override reads back through DeviceType when it tags
    ''' every identifier it adds.
    ''' </summary>
    Public Sub New(ByVal deviceType As DeviceType)
        MyBase.New(deviceType)
    End Sub

    ''' <summary>
    ''' Smallest variant: six identifiers follow the basic digitizer items, with four from the Multi
    ''' sensor, the pulse count from the Digitizer and the user comment with no sensor.
    ''' </summary>
    Protected Overrides Function ProfileForAgms() As ViewingProfile

        'TOF Items
        Dim TOFViewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        ' All family 
        AddBasicDigitizerItems(TOFViewingProfileData)

        ' AGMS family specific items
        With TOFViewingProfileData.Items
            ' Items are appended in the order written, so moving a line moves that entry within
            ' the profile's item list.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            ' Every override ends with this UserComment entry on Sensors.Null; adding new items
            ' above it keeps that layout the same across variants.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With

        ' A fresh ViewingProfileData is created on each call, so profiles returned by separate
        ' calls do not share an item list.
        Return New ViewingProfile(TOFViewingProfileData)

    End Function

    ''' <summary>
    ''' Fluoro variant with nine identifiers: it drops HVL from the plain set and adds peak average
    ''' rate, dose per pulse, average pulse duration and pulse rate.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsFluro() As ViewingProfile

        'TOF Items
        Dim TOFViewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        ' All family 
        AddBasicDigitizerItems(TOFViewingProfileData)

        ' AGMS family specific items
        With TOFViewingProfileData.Items
            ' Here the pulse count sits directly after kVp, earlier than in ProfileForAgms,
            ' because the list keeps insertion order.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With

        Return New ViewingProfile(TOFViewingProfileData)

    End Function

    ''' <summary>
    ''' Twelve identifiers, pairing Dose, DoseRate and DosePerPulse from Multi with the same item
    ''' types read from Sensors.DoseDiode.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDDFluro() As ViewingProfile

        'TOF Items
        Dim TOFViewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        ' All family 
        AddBasicDigitizerItems(TOFViewingProfileData)

        ' AGMS family specific items
        With TOFViewingProfileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            ' Same ItemType as the line above but a different sensor, so the triple differs and
            ' this is a second Dose entry rather than a repeat of the first.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With

        Return New ViewingProfile(TOFViewingProfileData)

    End Function

    ''' <summary>
    ''' One of the two largest lists at sixteen identifiers. It holds the Multi readings, the
    ''' DoseDiode dose trio, filtration, kV average and the three current items from the mA sensor.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDDClampFluro() As ViewingProfile

        'TOF Items
        Dim TOFViewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        ' All family 
        AddBasicDigitizerItems(TOFViewingProfileData)

        ' AGMS family specific items
        With TOFViewingProfileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            ' Average pulse duration appears only in this variant, ProfileForAgmsFluro and
            ' ProfileForAgmsICClampFluro.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
            ' Filtration appears only in this variant and ProfileForAgmsICClampFluro.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            ' The three current items use Sensors.mA and appear only in the three clamp variants.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulse, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With

        Return New ViewingProfile(TOFViewingProfileData)

    End Function

    ''' <summary>
    ''' Twelve identifiers: the Multi readings plus the mA current trio, with no second dose sensor.
    ''' Unlike the other two clamp variants, it has no Filtration or PulseAverageDuration entry.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsClampFluro() As ViewingProfile

        'TOF Items
        Dim TOFViewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        ' All family 
        AddBasicDigitizerItems(TOFViewingProfileData)

        ' AGMS family specific items
        With TOFViewingProfileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            ' CurrentRate is added before Current here, which is the reverse of the other clamp
            ' variants, so the two entries appear in swapped positions.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulse, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With

        Return New ViewingProfile(TOFViewingProfileData)

    End Function

    ''' <summary>
    ''' Same twelve-entry layout as ProfileForAgmsDDFluro, position for position, with
    ''' Sensors.IonChamber in place of Sensors.DoseDiode for the paired dose readings.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICFluro() As ViewingProfile

        'TOF Items
        Dim TOFViewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        ' All family 
        AddBasicDigitizerItems(TOFViewingProfileData)

        ' AGMS family specific items
        With TOFViewingProfileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            ' The ion chamber dose follows the Multi dose directly, matching where the DoseDiode
            ' dose sits in ProfileForAgmsDDFluro.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With

        Return New ViewingProfile(TOFViewingProfileData)

    End Function

    ''' <summary>
    ''' Same twelve positions as ProfileForAgmsICFluro, but the second-sensor entries are
    ''' dose-area-product items read from Sensors.DAPChamber rather than dose items from another
    ''' dose sensor.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDAPFluro() As ViewingProfile

        'TOF Items
        Dim TOFViewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        ' All family 
        AddBasicDigitizerItems(TOFViewingProfileData)

        ' AGMS family specific items
        With TOFViewingProfileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            ' A dose-area-product identifier takes the slot that the second-sensor Dose entry
            ' holds in the DD and IC fluoro variants.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            ' The rate form of the dose-area product sits beside the Multi DoseRate, as in the
            ' other paired layouts.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            ' The per-pulse form completes the trio and follows the Multi DosePerPulse, keeping
            ' each second-sensor entry after its Multi counterpart.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With

        Return New ViewingProfile(TOFViewingProfileData)

    End Function

    ''' <summary>
    ''' Mirrors ProfileForAgmsDDClampFluro entry for entry, all sixteen of them, with
    ''' Sensors.IonChamber replacing Sensors.DoseDiode. A change to one of these two lists usually
    ''' calls for the same change to the other.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICClampFluro() As ViewingProfile

        'TOF Items
        Dim TOFViewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        ' All family 
        AddBasicDigitizerItems(TOFViewingProfileData)

        ' AGMS family specific items
        With TOFViewingProfileData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            ' The three ion chamber readings come after HVL, in the same order as the Multi trio
            ' above them: dose, rate, per pulse.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            ' The current trio keeps the Current, CurrentRate, CurrentPerPulse order used in
            ' ProfileForAgmsDDClampFluro.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulse, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceType))
        End With

        ' With the basic digitizer items first, the returned profile lists those entries followed
        ' by the sixteen added here, in that order.
        Return New ViewingProfile(TOFViewingProfileData)

    End Function


End Class
End Namespace
