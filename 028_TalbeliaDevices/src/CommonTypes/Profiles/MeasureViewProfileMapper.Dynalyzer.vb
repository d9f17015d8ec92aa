' Builds fixed automatic viewing profiles for the overridable ProfileFor functions declared by
' ProfileMapper, with one function per sensor combination. Each function follows the same steps.
' It creates a ViewingProfileData under the shared automatic name and Guid, appends
' MeasurementItemIdentifierTriple entries of item type, sensor and the mapper's DeviceType, sets
' the grid size, and wraps the data in a ViewingProfile. The functions read only the inherited
' AutomaticProfileName, AutomaticProfileGuid and DeviceType members, so each call returns a new,
' independent profile. In every function the number of items equals ColumnCount times RowCount,
' and Empty items on the Null sensor fill cells that have no reading.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

Imports ItemTypes = Talbelia.Devices.AccuGold.Definitions.ItemTypes
Imports Sensors = Talbelia.Devices.AccuGold.Definitions.Sensors

Namespace CommonTypes.Profiles
    Partial Public Class MeasureViewProfileMapper
        Inherits ProfileMapper

        ''' <summary>
        ''' Twelve items fill the 3 by 4 grid exactly, so no Empty padding is needed here. Dose and
        ''' DoseRate are listed twice, once from the Multi sensor and once from DoseDiode, so the
        ''' item type alone does not tell two cells apart; the sensor in each triple is what keeps
        ''' them distinct.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapDDAndClampMammo() As ViewingProfile
            ' The Guid is built from AutomaticProfileGuid on each call and the same name is used,
            ' so every profile in this file carries the same identity; only the items and the grid
            ' size differ.
            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With profileData.Items
                ' DAP values come from DAPChamber, Duration from Digitizer, current from the mA
                ' sensor, and kV, HVL and filtration from the Multi sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            End With
            ' ColumnCount times RowCount must match the item count: 3 x 4 = 12 agrees with the
            ' twelve Add calls above. If items are added or removed without changing these two
            ' values, the count falls out of step with the grid.
            profileData.ColumnCount = 3
            profileData.RowCount = 4

            ' Nothing is cached, so each call rebuilds the whole layout and returns a fresh
            ' ViewingProfile.
            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' Dynalyzer-only layout of six items. The kV readings come from the Dynalyzer sensor
        ''' instead of the Multi sensor used in the layout above.
        ''' </summary>
        Protected Overrides Function ProfileForDynalyzer() As ViewingProfile
            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                ' Duration is read from Digitizer in every profile in this file, never from the
                ' Dynalyzer.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            End With
            ' 3 x 2 = 6 matches the six items, so no Empty entry is required.
            profileData.ColumnCount = 3
            profileData.RowCount = 2

            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' Starts with the same six Dynalyzer and Digitizer items as ProfileForDynalyzer, in the
        ''' same order, and then appends Current and CurrentRate from the mA sensor.
        ''' </summary>
        Protected Overrides Function ProfileForClampAndDynalyzer() As ViewingProfile
            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' Eight real readings leave one cell of the 3 x 3 grid unused, so this Empty item
                ' on the Null sensor pads the list to nine.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With
            profileData.ColumnCount = 3
            profileData.RowCount = 3

            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' The first five items match the Dynalyzer layout. TotalPulseCount moves to the last
        ''' position, and an Empty placeholder takes its old slot ahead of the DoseDiode readings.
        ''' </summary>
        Protected Overrides Function ProfileForDDAndDynalyzer() As ViewingProfile
            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                ' Padding sits in the middle of the list rather than at the end. Because position
                ' decides the cell, removing or moving this entry shifts every later item by one
                ' cell.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            End With
            profileData.ColumnCount = 3
            profileData.RowCount = 3

            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' The first nine entries are identical to those of ProfileForDDAndDynalyzer. The list then
        ''' adds DosePerPulse from DoseDiode and PulseRate from Digitizer, and the grid grows from
        ''' three rows to four.
        ''' </summary>
        Protected Overrides Function ProfileForDDAndDynalyzerFluro() As ViewingProfile
            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                ' Together with the earlier Empty entry, this pads ten readings up to the twelve
                ' cells of the 3 x 4 grid.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With
            profileData.ColumnCount = 3
            profileData.RowCount = 4

            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' Twelve entries, all readings except the last, split by blank lines into runs of three to
        ''' match ColumnCount. DosePermAs appears only in this profile and the Fluro variant below,
        ''' the two that list both DoseDiode and mA items.
        ''' </summary>
        Protected Overrides Function ProfileForDDClampAndDynalyzer() As ViewingProfile
            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
                ' Eleven readings leave one spare cell in the 3 x 4 grid, which this entry fills.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With
            profileData.ColumnCount = 3
            profileData.RowCount = 4

            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' This is the only layout here with four columns. Its sixteen cells hold thirteen readings
        ''' and three Empty entries, one at the end of each of the first three runs of four.
        ''' </summary>
        Protected Overrides Function ProfileForDDClampAndDynalyzerFluro() As ViewingProfile
            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            End With
            ' 4 x 4 = 16 matches the sixteen Add calls. If an item is inserted without adjusting
            ' the padding, the Empty entries no longer close their runs of four.
            profileData.ColumnCount = 4
            profileData.RowCount = 4

            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        ''' Dose and DoseRate come from IonChamber here instead of DoseDiode, and TotalPulseCount is
        ''' left out. Two Empty entries pad the seven readings to the nine cells of the 3 x 3 grid.
        ''' </summary>
        Protected Overrides Function ProfileForIcAndDynalyzer() As ViewingProfile
            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With profileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                ' The trailing Empty fills the last cell after the two IonChamber readings,
                ' bringing the item count to 3 x 3 = 9.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With
            profileData.ColumnCount = 3
            profileData.RowCount = 3

            Return New ViewingProfile(profileData)
        End Function
    End Class
End Namespace
