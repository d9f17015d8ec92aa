' Builds the default viewing profiles that ListViewProfileMapper returns for each sensor
' combination of a device. Each profile is a ViewingProfileData under the shared automatic name
' and GUID, filled with MeasurementItemIdentifierTriple entries and wrapped in a ViewingProfile.
' Each triple pairs an item type with the sensor that reports it and the mapper's DeviceType, so
' one item type such as Dose can appear several times when several sensors report it. Most
' builders call AddBasicDigitizerItems first and then append their own triples. Several
' mammography overrides build nothing and return the profile of a related configuration instead.
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports System.Collections.ObjectModel
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
Partial Public Class ListViewProfileMapper : Inherits ProfileMapper

#Region "Profile Romios"

#Region "ProfileForXXX Methods"
    ''' <summary>
    ''' Profile for a DAP chamber with digitizer pulse data: the DAP total, rate and per-pulse
    ''' values, then pulse rate, pulse count and a user comment.
    ''' </summary>
    Protected Overrides Function ProfileForDAPFluro() As ViewingProfile
        ' Every profile built in this class uses the same automatic name and GUID, so profiles
        ' differ only in their items; New Guid throws if AutomaticProfileGuid is not a valid GUID
        ' string.
        Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        ' Called before any Add below so the basic digitizer entries come first in the collection;
        ' moving the call after the Adds would change the item order.
        Me.AddBasicDigitizerItems(data)

        ' Local alias for data.Items; each Add appends in call order, so the order of these lines
        ' is the order of the entries.
        Dim items As Collection(Of MeasurementItemIdentifierTriple) = data.Items
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
        ' Sensors.Null ties the comment entry to no sensor; every builder in this class except
        ' ProfileForClamp ends with this entry.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))

        Return New ViewingProfile(data)
    End Function


    ''' <summary>
    ''' Adds DAP chamber, dose diode and mA clamp readings after the basic digitizer items, nine
    ''' triples in all.
    ''' </summary>
    Protected Overrides Function ProfileForDAPDDClamp() As ViewingProfile
        Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Me.AddBasicDigitizerItems(data)

        Dim items As Collection(Of MeasurementItemIdentifierTriple) = data.Items
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))
        ' Diode dose and dose rate sit alongside the DAP values, each keyed to its own sensor.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
        ' Current and CurrentRate are the only entries here taken from the mA sensor.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))

        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' The ion chamber and the dose diode each contribute the same three item types; because the
    ''' sensor is part of each triple, Dose, DoseRate and DosePerPulse each appear twice as separate
    ''' entries.
    ''' </summary>
    Protected Overrides Function ProfileForICDDFluro() As ViewingProfile
        Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        Me.AddBasicDigitizerItems(data)

        Dim items As Collection(Of MeasurementItemIdentifierTriple) = data.Items
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, Me.DeviceType))

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, Me.DeviceType))

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))

        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Same layout as ProfileForICDDFluro, with the three ion chamber entries replaced by the three
    ''' DAP chamber quantities.
    ''' </summary>
    Protected Overrides Function ProfileForDAPDDFluro() As ViewingProfile
        Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Me.AddBasicDigitizerItems(data)

        Dim items As Collection(Of MeasurementItemIdentifierTriple) = data.Items
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, Me.DeviceType))

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, Me.DeviceType))

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))

        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Smallest diode profile: dose and dose rate from the diode plus the pulse count, with no
    ''' per-pulse or pulse-rate entries.
    ''' </summary>
    Protected Overrides Function ProfileForDD() As ViewingProfile
        Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Me.AddBasicDigitizerItems(data)

        Dim items As Collection(Of MeasurementItemIdentifierTriple) = data.Items

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))

        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Unlike most builders here, this one does not call AddBasicDigitizerItems, so the list built
    ''' below starts with the diode dose instead of the basic digitizer entries.
    ''' </summary>
    Protected Overrides Function ProfileForDDFluro() As ViewingProfile
        Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        Dim items As Collection(Of MeasurementItemIdentifierTriple) = data.Items
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
        ' Duration is added explicitly here and placed second, right after the dose rather than
        ' with the other digitizer entries.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Mammography profile in which kVp, filtration, dose, dose rate, HVL, tube anode and tube
    ''' filter all come from Sensors.Multi, and only the pulse count comes from the digitizer.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsMammo() As ViewingProfile
        Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Me.AddBasicDigitizerItems(data)

        Dim items As Collection(Of MeasurementItemIdentifierTriple) = data.Items
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, Me.DeviceType))

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Returns the ProfileForAgmsIC profile unchanged, so any edit to that builder also changes
    ''' this mammography variant.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICMammo() As ViewingProfile
        Return ProfileForAgmsIC()
    End Function

    ''' <summary>
    ''' Returns the ProfileForAgmsDAP profile unchanged; edits to that builder carry over here.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDAPMammo() As ViewingProfile
        Return ProfileForAgmsDAP()
    End Function

    ''' <summary>
    ''' Lists Dose and DoseRate from both Sensors.Multi and Sensors.DoseDiode as separate entries.
    ''' It also adds the DoseRatioDDByAgms item, which is registered under the DoseDiode sensor
    ''' rather than Multi.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDDMammo() As ViewingProfile
        Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Me.AddBasicDigitizerItems(data)

        Dim items As Collection(Of MeasurementItemIdentifierTriple) = data.Items
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, Me.DeviceType))

        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Combines Multi readings with the mA clamp current. Unlike ProfileForAgmsMammo and
    ''' ProfileForAgmsDDMammo, it appends no TotalPulseCount entry of its own.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsClampMammo() As ViewingProfile
        Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Me.AddBasicDigitizerItems(data)

        Dim items As Collection(Of MeasurementItemIdentifierTriple) = data.Items
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
        ' DosePermAs is keyed to Sensors.Multi, while the current entries above come from
        ' Sensors.mA.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, Me.DeviceType))


        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Reuses the AgmsICDD fluoroscopy profile for mammography, so both configurations share one
    ''' item list.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICDDMammo() As ViewingProfile
        Return ProfileForAgmsICDDFluro()
    End Function

    ''' <summary>
    ''' Reuses the AgmsDAPDD fluoroscopy profile, so both configurations share one item list.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDAPDDMammo() As ViewingProfile
        Return ProfileForAgmsDAPDDFluro()
    End Function

    ''' <summary>
    ''' Returns the ProfileForAgmsICClamp profile unchanged.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICClampMammo() As ViewingProfile
        Return ProfileForAgmsICClamp()
    End Function

    ''' <summary>
    ''' Returns the ProfileForAgmsDAPClamp profile unchanged.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDAPClampMammo() As ViewingProfile
        Return ProfileForAgmsDAPClamp()
    End Function


#End Region '/ProfileForXXX Methods


#End Region '/ Profile Romios

#Region "Profile Diagnostic"

    ''' <summary>
    ''' Diagnostic clamp profile. It does not call AddBasicDigitizerItems and has no user comment
    ''' entry. It is also the only builder here that sets the grid size.
    ''' </summary>
    Protected Overrides Function ProfileForClamp() As ViewingProfile
        Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        Dim items As Collection(Of MeasurementItemIdentifierTriple) = data.Items
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))

        ' Duration and the two pulse entries come from the digitizer; the three current entries
        ' come from the mA sensor.
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulse, Sensors.mA, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
        items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))

        ' Three columns by two rows gives six cells, which matches the six triples added above; a
        ' seventh item added without changing these counts would exceed the cell count.
        data.ColumnCount = 3
        data.RowCount = 2

        Return New ViewingProfile(data)
    End Function

#End Region '/Profile Diagnostic

End Class
End Namespace
