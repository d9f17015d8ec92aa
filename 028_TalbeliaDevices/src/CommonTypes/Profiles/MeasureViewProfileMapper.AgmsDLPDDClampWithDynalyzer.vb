' Builds the automatic viewing profiles that a MeasureViewProfileMapper hands out for several
' sensor combinations. The two Dynalyzer overrides each fill a fresh ViewingProfileData with
' sixteen measurement item triples, each tagged with DeviceType, sized as a 4 by 4 grid and
' wrapped in a ViewingProfile. The remaining overrides build nothing themselves: each Fluro or
' Mammo variant forwards to a shared builder without a modality suffix, so both modalities get the
' same profile there.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles

    Partial Public Class MeasureViewProfileMapper
        Inherits ProfileMapper

#Region "Constants"
#End Region

#Region "Overrides"
        'Automatric View Profiles
        Protected Overrides Function ProfileForAgmsDLPDDClampAndDynalyzerFluro() As ViewingProfile
            ' The Fluro and Mammo builders both use AutomaticProfileName and AutomaticProfileGuid,
            ' so their profiles carry the same name and identity and differ only in their item
            ' lists.
            Dim automaticProfile As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            Dim miit As Collection(Of MeasurementItemIdentifierTriple) = automaticProfile.Items

            ' Fluro list in groups: Dynalyzer kV readings with digitizer duration, then DLP
            ' chamber and dose diode, then Multi sensor, then mA and digitizer counts.
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            ' The Empty item on the Null sensor takes a slot without a reading, so this first
            ' group still holds four entries before the DLP group begins.
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

            ' Unlike the Mammo list, this group has five entries because DosePerPulse from the
            ' dose diode is included here.
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))

            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' TotalPulseCount sits in this late group for Fluro, while the Mammo list places it in
            ' the first group instead of the Empty slot.
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))

            ' Four columns by four rows gives 16 cells, matching the 4 + 5 + 3 + 3 + 1 = 16 items
            ' added above; adding or removing an item without changing these counts puts the list
            ' and the grid size out of step.
            automaticProfile.ColumnCount = 4
            automaticProfile.RowCount = 4

            Return New ViewingProfile(automaticProfile)
        End Function

        Protected Overrides Function ProfileForAgmsDLPDDClampAndDynalyzerMammo() As ViewingProfile
            Dim automaticProfile As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            Dim miit As Collection(Of MeasurementItemIdentifierTriple) = automaticProfile.Items

            ' The Mammo list drops DosePerPulse and PulseRate and adds Filtration, TubeAnode and
            ' TubeFilter from the Multi sensor.
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))

            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))


            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType))
            miit.Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType))

            ' The Mammo groups hold 4 + 4 + 4 + 4 = 16 items, again matching the 4 by 4 grid.
            automaticProfile.ColumnCount = 4
            automaticProfile.RowCount = 4

            Return New ViewingProfile(automaticProfile)
        End Function

        ''' <summary>
        ''' The Fluro and Mammo overrides for this sensor set both forward to
        ''' ProfileForAmgsDLPDDAndClamp, so a change there affects both modalities at once.
        ''' </summary>
        Protected Overrides Function ProfileForAmgsDLPDDAndClampFluro() As ViewingProfile
            Return ProfileForAmgsDLPDDAndClamp()
        End Function

        Protected Overrides Function ProfileForDLPDDClampFluro() As ViewingProfile
            Return ProfileForDLPDDClamp()
        End Function

        Protected Overrides Function ProfileForAmgsDLPDDAndClampMammo() As ViewingProfile
            Return ProfileForAmgsDLPDDAndClamp()
        End Function

        ''' <summary>
        ''' Each DAPCheck Mammo override returns the builder with the same sensor name and no
        ''' modality suffix.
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

#End Region

    End Class
End Namespace
