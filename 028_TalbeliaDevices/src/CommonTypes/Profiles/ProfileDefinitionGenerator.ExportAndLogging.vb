' Builds two fixed profiles for the device type held in the class's shared _deviceType field: an
' export profile wrapped as an AutoProfile and an auto-log profile wrapped as a ViewingProfile.
' Each starts from a ViewingProfileData named and keyed by a constant GUID string, so every call
' yields a profile with the same identity. The export profile gets its items from
' BuildGeneralDoseProfileSettings, while the logging profile lists its own items and grid size
' here.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles

    Partial Public NotInheritable Class ProfileDefinitionGenerator

        ''' <summary>
        ''' Both IDs are parsed by New Guid on each call, so they must keep a valid GUID format and
        ''' stay distinct, or the two profiles would share an identity.
        ''' </summary>
        Private Const EXPORT_PROFILE_ID As String = “47926F0D-7F03-4F2F-B3C5-E981863AE310”                      ' not pretty but unique
        Private Const LOGGING_PROFILE_ID As String = “B98B4E8C-0E52-4648-A610-D6FA5404FCFB”                     ' not pretty but it will do

        Public Shared Function CreateExportProfile() As AutoProfile
            Dim data As ViewingProfileData = New ViewingProfileData(”Export Profile”, New Guid(EXPORT_PROFILE_ID))
            ' Item selection is delegated, so this profile follows whatever general dose settings
            ' that method applies for _deviceType.
            BuildGeneralDoseProfileSettings(data, _deviceType)

            Return New AutoProfile(data)
        End Function

        Public Shared Function CreateLoggingProfile() As ViewingProfile
            Dim definition As ViewingProfileData = New ViewingProfileData(”Auto Log Profile”, New Guid(LOGGING_PROFILE_ID))
            ' Items is a reference to the definition's own collection, so each Add below fills the
            ' definition directly.
            Dim items As Collection(Of MeasurementItemIdentifierTriple) = definition.Items

            ' Each entry pairs an item type with a sensor, so the same type, such as Dose, appears
            ' once per sensor as a separate item.
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, _deviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, _deviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, _deviceType))

            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, _deviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, _deviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, _deviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, _deviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, _deviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, _deviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, _deviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, _deviceType))

            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, _deviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, _deviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, _deviceType))

            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, _deviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, _deviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, _deviceType))

            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, _deviceType))
            items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, _deviceType))

            ' The 19 items above fit a 4 by 5 grid of 20 cells with one cell spare.
            definition.ColumnCount = 4
            definition.RowCount = 5
            Return New ViewingProfile(definition)
        End Function

    End Class

End Namespace
