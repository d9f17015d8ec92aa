' Builds the fixed measurement-view layouts for a family of device configurations, one override
' per configuration that the ProfileMapper base class exposes. Each override follows the same
' steps: it creates a ViewingProfileData under AutomaticProfileName and a GUID, and adds
' MeasurementItemIdentifierTriple entries in display order. Each triple pairs an item type with
' the sensor that produces it and with this mapper's DeviceType. The override then sets the grid
' size and wraps the data in a ViewingProfile. In every method the number of added items equals
' ColumnCount × RowCount, and that match must hold whenever items or dimensions change.
Imports System.Collections.ObjectModel
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Profiles
Imports Talbelia.Devices.CommonTypes
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles

    Partial Public Class MeasureViewProfileMapper

        Inherits ProfileMapper

#Region "AGDLPFluro"

        ''' <summary>
        ''' Builds a 4 × 3 grid of twelve items that combines dose-length-product readings from the
        ''' DLPChamber sensor with dose, kV and HVL readings from the Multi sensor and pulse and
        ''' timing readings from the Digitizer sensor.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPFluro() As ViewingProfile

            ' Uses the shared automatic name and GUID, so this profile has the same identity as
            ' the other overrides that pass AutomaticProfileGuid.
            Dim ret As ViewingProfileData = New ViewingProfileData(Talbelia.Devices.CommonTypes.Profiles.MeasureViewProfileMapper.AutomaticProfileName,
                                                        New Guid(Talbelia.Devices.CommonTypes.Profiles.MeasureViewProfileMapper.AutomaticProfileGuid))

            ' Items are added to the collection obtained from ret.Items, and their order is the
            ' order in which the view lays them out, so reordering these lines changes the
            ' on-screen arrangement.
            Dim col As Collection(Of MeasurementItemIdentifierTriple) = ret.Items
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))

            ' Twelve items were added above, which matches 4 columns × 3 rows; adding or removing
            ' an item requires changing one of these values.
            ret.ColumnCount = 4
            ret.RowCount = 3

            Return New ViewingProfile(ret)

        End Function

#End Region

#Region "AGDLPClampFluro"

        ''' <summary>
        ''' Same construction as the other overrides, but it also includes Current and CurrentRate
        ''' from the mA sensor, for fifteen real readings.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPClampFluro() As ViewingProfile

            Dim ret As ViewingProfileData = New ViewingProfileData(Talbelia.Devices.CommonTypes.Profiles.MeasureViewProfileMapper.AutomaticProfileName,
                                                        New Guid(Talbelia.Devices.CommonTypes.Profiles.MeasureViewProfileMapper.AutomaticProfileGuid))

            Dim col As Collection(Of MeasurementItemIdentifierTriple) = ret.Items
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' The Empty item with the Null sensor brings the count from 15 to 16, matching the 4 ×
            ' 4 grid set below; removing it leaves one cell of the grid without an item.
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

            ' Sixteen items, Empty included, give 4 columns × 4 rows.
            ret.ColumnCount = 4
            ret.RowCount = 4

            Return New ViewingProfile(ret)

        End Function

#End Region

#Region "AGDLPDDFluro"

        ''' <summary>
        ''' Repeats the first twelve items of the clamp fluoro layout, then adds dose readings from
        ''' the DoseDiode sensor in place of the kV-average and mA entries.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDDFluro() As ViewingProfile
            Dim ret As ViewingProfileData = New ViewingProfileData(Talbelia.Devices.CommonTypes.Profiles.MeasureViewProfileMapper.AutomaticProfileName,
                                                        New Guid(Talbelia.Devices.CommonTypes.Profiles.MeasureViewProfileMapper.AutomaticProfileGuid))

            Dim col As Collection(Of MeasurementItemIdentifierTriple) = ret.Items
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            ' Dose, DoseRate and DosePerPulse already appear above with Sensors.Multi; the triple
            ' differs here only by sensor, so these three are separate items for the DoseDiode
            ' readings and do not duplicate the Multi ones.
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
            ' Pads the fifteen real items to 16 so the count fits the 4 × 4 grid below.
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

            ret.ColumnCount = 4
            ret.RowCount = 4

            Return New ViewingProfile(ret)
        End Function

#End Region

#Region "AGDLP"
        ''' <summary>
        ''' Same twelve-item, 4 × 3 layout as the AGDLPFluro profile, except that Filtration from
        ''' Multi takes the slot that DoseLengthProductPerPulse holds there.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLP() As ViewingProfile

            Dim ret As ViewingProfileData = New ViewingProfileData(Talbelia.Devices.CommonTypes.Profiles.MeasureViewProfileMapper.AutomaticProfileName,
                                                       New Guid(Talbelia.Devices.CommonTypes.Profiles.MeasureViewProfileMapper.AutomaticProfileGuid))

            Dim col As Collection(Of MeasurementItemIdentifierTriple) = ret.Items
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))

            ret.ColumnCount = 4
            ret.RowCount = 3

            Return New ViewingProfile(ret)

        End Function
#End Region

#Region "AGDLPClamp"

        ''' <summary>
        ''' Twelve items in 3 columns × 4 rows, and the only layout here that includes DosePermAs;
        ''' the mA sensor supplies Current and CurrentRate.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPClamp() As ViewingProfile

            Dim ret As ViewingProfileData = New ViewingProfileData(Talbelia.Devices.CommonTypes.Profiles.MeasureViewProfileMapper.AutomaticProfileName,
                                                        New Guid(Talbelia.Devices.CommonTypes.Profiles.MeasureViewProfileMapper.AutomaticProfileGuid))

            Dim col As Collection(Of MeasurementItemIdentifierTriple) = ret.Items
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))

            ' Columns and rows are the reverse of the 4 × 3 profiles; the item count is still 12 =
            ' 3 × 4.
            ret.ColumnCount = 3
            ret.RowCount = 4

            Return New ViewingProfile(ret)

        End Function

#End Region

#Region "AGDLPDD"

        ''' <summary>
        ''' Twelve items in a 3 × 4 grid, which lists Dose and DoseRate once from the Multi sensor
        ''' and once from the DoseDiode sensor.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDD() As ViewingProfile

            ' Unlike every other override in this class, this one passes a literal GUID rather
            ' than AutomaticProfileGuid, so a change to that shared constant does not reach this
            ' profile, and its identity is fixed by the string below.
            Dim ret As ViewingProfileData = New ViewingProfileData(Talbelia.Devices.CommonTypes.Profiles.MeasureViewProfileMapper.AutomaticProfileName,
                                                        New Guid("8D93C909-7667-476D-8518-8D2C881E1BAC"))

            Dim col As Collection(Of MeasurementItemIdentifierTriple) = ret.Items
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            ' These DoseDiode entries share item types with the Multi entries at the top of the
            ' list and are kept distinct by their sensor.
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            ret.ColumnCount = 3
            ret.RowCount = 4

            Return New ViewingProfile(ret)

        End Function

#End Region

#Region "DLP"

        ''' <summary>
        ''' Builds a nine-item, 3 × 3 layout with no Multi-sensor readings; it shows DLPChamber and
        ''' Digitizer items only, including temperature, air pressure and trigger level.
        ''' </summary>
        Protected Overrides Function ProfileForDLP() As ViewingProfile

            Dim ret As ViewingProfileData = New ViewingProfileData(Talbelia.Devices.CommonTypes.Profiles.MeasureViewProfileMapper.AutomaticProfileName,
                                                        New Guid(Talbelia.Devices.CommonTypes.Profiles.MeasureViewProfileMapper.AutomaticProfileGuid))

            Dim col As Collection(Of MeasurementItemIdentifierTriple) = ret.Items
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            ' Temperature is taken from the DLPChamber sensor here while AirPressure and
            ' TriggerLevel come from the Digitizer, so the sensor in each triple has to match the
            ' sensor that reports that item.
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.AirPressure, Sensors.Digitizer, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, DeviceType))

            ' Nine items fill 3 columns × 3 rows exactly.
            ret.ColumnCount = 3
            ret.RowCount = 3

            Return New ViewingProfile(ret)

        End Function

#End Region

#Region "DLPDD"

        ''' <summary>
        ''' The smallest layout: six items in a 3 × 2 grid, with dose values from the DoseDiode
        ''' sensor instead of Multi.
        ''' </summary>
        Protected Overrides Function ProfileForDLPDD() As ViewingProfile

            Dim ret As ViewingProfileData = New ViewingProfileData(Talbelia.Devices.CommonTypes.Profiles.MeasureViewProfileMapper.AutomaticProfileName,
                                                        New Guid(Talbelia.Devices.CommonTypes.Profiles.MeasureViewProfileMapper.AutomaticProfileGuid))
            Dim col As Collection(Of MeasurementItemIdentifierTriple) = ret.Items
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            ' Dose and DoseRate are keyed to DoseDiode, so this view shows no Multi-sensor dose
            ' even though the same item types use Multi in other profiles.
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            col.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            ' Six items give 3 columns × 2 rows; adding a seventh would need a larger grid, or
            ' padding with an Empty/Null item to reach the next full size (for example 3 × 3 = 9).
            ret.ColumnCount = 3
            ret.RowCount = 2

            Return New ViewingProfile(ret)

        End Function

#End Region

    End Class

End Namespace
