' Builds fixed dashboard layouts for several combinations of attached sensors, one override per
' combination, each returning a ViewingProfile. Every method follows the same three steps. It
' creates a ViewingProfileData under the automatic profile name and GUID. It appends
' MeasurementItemIdentifierTriple entries, each naming an item type, the sensor that supplies it
' and the DeviceType. It then sets the grid size and wraps the data. In every method the number of
' added items equals ColumnCount times RowCount, either 3 × 4 = 12 or 4 × 4 = 16, and Empty/Null
' entries pad the list so those products hold.
Option Strict On
Option Explicit On
Option Infer Off

Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports System.Collections.ObjectModel
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
    Partial Public Class MeasureViewProfileMapper
        Inherits ProfileMapper

#Region " Constants "

#End Region

#Region " Dose/Dynalyzer "

        ''' <summary>
        ''' Layout for the DLP chamber, dose diode, mA clamp and Dynalyzer together. Its twelve
        ''' items fall in runs of three by source: Dynalyzer kV readings with duration, then the DLP
        ''' chamber, then the dose diode, then the mA clamp with the total pulse count.
        ''' </summary>
        Protected Overrides Function ProfileForDLPDDClampAndDynalyzer() As ViewingProfile
            ' Every override here uses the same AutomaticProfileName and GUID, so the resulting
            ' profiles share one identity and differ only in their items and grid size. New Guid
            ' throws a FormatException if AutomaticProfileGuid is not a valid GUID string.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            ' Items go in display order, so each Add fixes one slot of the grid.
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                ' The DLP chamber gives only two readings here, so this Empty/Null slot fills the
                ' third place and lets the dose diode group start a fresh run of three. Removing
                ' it would shift every later item by one slot.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            End With
            ' 3 columns × 4 rows = 12 slots, matching the twelve Adds above. Adding or removing an
            ' item without changing these counts leaves the list and the grid out of step.
            data.ColumnCount = 3
            data.RowCount = 4
            Return New ViewingProfile(data)
        End Function

#End Region

#Region " Dose/Dynalyzer/Fluro "

        ''' <summary>
        ''' Fluoroscopy variant of the layout above. It adds DLP per pulse, dose per pulse and pulse
        ''' rate, so it needs four columns and sixteen slots.
        ''' </summary>
        Protected Overrides Function ProfileForDLPDDClampAndDynalyzerFluro() As ViewingProfile
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' Pads the Dynalyzer and duration run to four entries, because with 4 columns each
                ' sensor group takes one run of four.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
                ' The DLP chamber supplies three readings in this layout, so one Empty completes
                ' its run of four.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            End With
            ' 4 × 4 = 16, matching the sixteen items added above.
            data.ColumnCount = 4
            data.RowCount = 4
            Return New ViewingProfile(data)
        End Function

#End Region

#Region " AGMS - DLP and Dynalyzer "

        ''' <summary>
        ''' AGMS layout with the DLP chamber and Dynalyzer. It adds the Dynalyzer KVPPV and the
        ''' digitizer FullWidthHalfMax, and takes kV average, dose and HVL from Sensors.Multi.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPAndDynalyzer() As ViewingProfile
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
                ' KVAverage appears a second time, now from Sensors.Multi. The triple includes the
                ' sensor as well as the item type, so the two entries are distinct slots fed by
                ' different sources.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            End With
            ' 3 × 4 = 12 slots for the twelve items.
            data.ColumnCount = 3
            data.RowCount = 4
            Return New ViewingProfile(data)
        End Function

#End Region

#Region " AGMS - DLP and Dynalyzer/Fluroscopy "

        ''' <summary>
        ''' Fluoroscopy form of the AGMS DLP and Dynalyzer layout. It adds pulse rate, DLP per pulse
        ''' and a Sensors.Multi dose per pulse across a 4 × 4 grid.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPAndDynalyzerFluro() As ViewingProfile
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' Closes the first run of four after the kV, kVp and duration readings. The second
                ' run then holds KVPPV, FullWidthHalfMax, an Empty and PulseRate.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' The final run of four holds only Sensors.Multi readings: kV average, dose, dose
                ' per pulse and HVL.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            End With
            ' 4 × 4 = 16, matching the sixteen items added above.
            data.ColumnCount = 4
            data.RowCount = 4
            Return New ViewingProfile(data)
        End Function

#End Region

#Region " AGMS - DLP and Dynalyzer/Mammography "

        ''' <summary>
        ''' Mammography variant. Its first two runs match the AGMS fluoroscopy layout, except that
        ''' TotalPulseCount takes the place of PulseRate. It drops DLP per pulse and uses six
        ''' Sensors.Multi items, among them filtration, tube anode and tube filter.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPAndDynalyzerMammo() As ViewingProfile
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                ' The third run mixes sources: two DLP chamber readings followed by Filtration and
                ' Dose from Sensors.Multi, so this run needs no Empty padding.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType))
            End With
            ' 4 × 4 = 16 slots for the sixteen items.
            data.ColumnCount = 4
            data.RowCount = 4
            Return New ViewingProfile(data)
        End Function

#End Region

#Region " AGMS - DLP and Clamp/Dynalyzer "

        ''' <summary>
        ''' AGMS layout with the DLP chamber, mA clamp and Dynalyzer. The Sensors.Multi readings
        ''' move up to the second run, and the mA clamp readings share the last run with dose per
        ''' mAs.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPClampAndDynalyzer() As ViewingProfile
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' The second run of three holds the Sensors.Multi kV average, dose and HVL, so it
                ' needs no Empty padding.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' The mA clamp readings start the last run of three, after the DLP chamber run
                ' that ends with TotalPulseCount.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' Dose per mAs comes from Sensors.Multi, like the other dose reading in this layout:
                ' no ion chamber is attached.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
            End With
            ' 3 × 4 = 12 slots for the twelve items; DosePermAs is the twelfth item and fills the
            ' last slot.
            data.ColumnCount = 3
            data.RowCount = 4
            Return New ViewingProfile(data)
        End Function

#End Region
    End Class
End Namespace
