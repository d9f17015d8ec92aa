' Builds the automatic viewing layouts for setups that pair a DLPChamber sensor with Dynalyzer,
' DAPCheckPlus, DoseDiode or mA sensors, with one override per setup returning a ViewingProfile.
' Every method follows the same pattern. It creates ViewingProfileData under the shared automatic
' name and Guid, then appends MeasurementItemIdentifierTriple entries (item type, sensor, and the
' mapper's DeviceType) in a fixed order. It then sets ColumnCount and RowCount and wraps the data.
' In each method the entry count equals ColumnCount times RowCount, and Empty items on the Null
' sensor fill the unused slots. The Fluro variants add PulseRate and per-pulse items, sometimes in
' slots the matching non-Fluro list leaves Empty.
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles
Partial Public Class MeasureViewProfileMapper
    Inherits ProfileMapper

#Region "Constants"
#End Region

#Region "Methods"
    ''' <summary>
    ''' The only layout here without the Dynalyzer: kV, dose, dose rate and HVL come from the Multi
    ''' sensor, while DAPCheckPlus, DoseDiode and mA supply the rest. Its 15 real items plus one
    ''' Empty pad give 16 entries for the 4 by 4 grid.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDLPDDClampAndDAPCheckFluro() As ViewingProfile
        ' New Guid(String) throws FormatException if AutomaticProfileGuid is not a valid Guid
        ' string. Every method in this file passes the same name and Guid, so the profiles it
        ' builds cannot be told apart by those two values.
        Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With data.Items
            ' Entries are appended in the order they should appear, so reordering these calls
            ' changes where each item lands in the layout; DeviceType is read from the mapper for
            ' every triple.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' The single pad takes the count from 15 to 16, matching 4 columns times 4 rows.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With
        ' Keep ColumnCount times RowCount equal to the number of entries added above, as every
        ' method here does, when adding or removing items.
        data.ColumnCount = 4
        data.RowCount = 4
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Nine entries for a 3 by 3 grid: seven real items with Empty pads in positions 6 and 9.
    ''' Duration and FullWidthHalfMax come from the Digitizer, not the Dynalyzer.
    ''' </summary>
    Protected Overrides Function ProfileForDLPAndDynalyzer() As ViewingProfile
        Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            ' This pad holds the slot that the Fluro variant fills with PulseRate.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With
        data.ColumnCount = 3
        data.RowCount = 3
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' The first five entries and the two DLPChamber items match ProfileForDLPAndDynalyzer. The
    ''' pads in positions 6 and 9 are replaced by PulseRate and DoseLengthProductPerPulse, so all
    ''' nine slots of the 3 by 3 grid hold real items and none need padding.
    ''' </summary>
    Protected Overrides Function ProfileForDLPAndDynalyzerFluro() As ViewingProfile
        Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
        End With
        data.ColumnCount = 3
        data.RowCount = 3
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Extends the DLP and Dynalyzer set with TotalPulseCount and the mA Current and CurrentRate
    ''' items. That gives ten real items, and Empty pads in positions 6 and 12 bring the list to 12
    ''' for 3 columns by 4 rows.
    ''' </summary>
    Protected Overrides Function ProfileForDLPClampAndDynalyzer() As ViewingProfile
        Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' The trailing pad is needed because ten real items leave two of the twelve slots
            ' empty.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With
        data.ColumnCount = 3
        data.RowCount = 4
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Widens to 4 columns by 4 rows because PulseRate and DoseLengthProductPerPulse take the real
    ''' item count to 12. The other four slots, in positions 4, 7, 8 and 16, are Empty pads that
    ''' give the 16 entries.
    ''' </summary>
    Protected Overrides Function ProfileForDLPClampAndDynalyzerFluro() As ViewingProfile
        Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            ' Pads sit between real items here, so deleting one shifts every later item forward by
            ' one slot and leaves the list one short of 16.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' The per-pulse DLP value is placed after the mA items, unlike
            ' ProfileForDLPAndDynalyzerFluro, where it directly follows the other DLPChamber
            ' entries.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With
        data.ColumnCount = 4
        data.RowCount = 4
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Same Dynalyzer and Digitizer block as the clamp layout, but TotalPulseCount moves to
    ''' position 6 and DoseDiode Dose and DoseRate replace the mA items. With ten real items, pads
    ''' in positions 9 and 12 make 12 entries for 3 by 4.
    ''' </summary>
    Protected Overrides Function ProfileForDLPDDAndDynalyzer() As ViewingProfile
        Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            ' Pads the third slot of the DLPChamber group, which the Fluro variant fills with
            ' DoseLengthProductPerPulse.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With
        data.ColumnCount = 3
        data.RowCount = 4
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Built from ProfileForDLPAndDynalyzer's list with three changes: FullWidthHalfMax in position
    ''' 5 becomes PulseRate, the pad in position 9 becomes DoseLengthProductPerPulse, and the pad in
    ''' position 12 becomes DosePerPulse. The result is 12 real items for 3 by 4 with no padding.
    ''' </summary>
    Protected Overrides Function ProfileForDLPDDAndDynalyzerFluro() As ViewingProfile
        Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            ' DosePerPulse closes the DoseDiode group, so each sensor block ends with its
            ' per-pulse value, as the DLPChamber block above does.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
        End With
        ' The row count stays at 4, as in the non-Fluro version, because the added items occupy
        ' former pad or replaced slots rather than lengthening the list.
        data.ColumnCount = 3
        data.RowCount = 4
        Return New ViewingProfile(data)
    End Function
#End Region

End Class
End Namespace
