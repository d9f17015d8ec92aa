' Builds fixed automatic viewing layouts for sensor combinations that pair a Dynalyzer with dose,
' DAP or mA sensors, each layout being a grid of measurement cells. Every override follows the
' same steps: create a ViewingProfileData under the shared automatic name and GUID, fill its Items
' list in the order marked by the row comments, then set ColumnCount and RowCount and wrap the
' data in a ViewingProfile. The number of items added always equals ColumnCount times RowCount, so
' a layout change must keep the two in step. Rows that are shorter than the grid width are padded
' with Empty items on the Null sensor.
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
Partial Public Class MeasureViewProfileMapper
  Inherits ProfileMapper



  ''' <summary>
  ''' Three-column layout of 12 items. The kV readings and exposure timing come first, then each
  ''' dose sensor gets a row of dose, dose rate and dose per pulse. PulseRate sits in row 2 where
  ''' the non-fluoro DAP layout has FullWidthHalfMax.
  ''' </summary>
  Protected Overrides Function ProfileForICDDAndDynalyzerFluro() As ViewingProfile

    ' Every method here passes the same AutomaticProfileName and AutomaticProfileGuid. The GUID
    ' therefore identifies the automatic profile itself, not which sensor combination produced it.
    Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
    With data.Items

      'Row1
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
      ' The voltage items are read from the Dynalyzer, while the timing items in this row and the
      ' next are read from the Digitizer. The sensor named in each triple is what binds a cell to
      ' its source, so both ItemTypes and Sensors must match.
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
      'Row 2
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
      'Row3
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
      'Row4
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))

    End With

    ' These sizes must agree with the item count above: 3 columns by 4 rows gives the 12 triples
    ' added. Adding a cell without resizing, or the reverse, leaves the item list and the grid out
    ' of step.
    data.ColumnCount = 3
    data.RowCount = 4
    Return New ViewingProfile(data)

  End Function


  ''' <summary>
  ''' Three-column layout for the DAP chamber with dose diode, without fluoro items. Row 2 shows
  ''' FullWidthHalfMax instead of PulseRate. The DAP and diode rows carry only two readings each, so
  ''' each of those rows is filled out to three cells.
  ''' </summary>
  Protected Overrides Function ProfileForDapDDAndDynalyzer() As ViewingProfile

    Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
    With data.Items

      'Row 1
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
      'Row 2
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
      'Row 3
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
      ' A placeholder cell with ItemTypes.Empty and Sensors.Null keeps row 3 at three entries.
      ' Without it, the diode dose would move up into this row and every later cell would shift
      ' one place.
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
      'Row 4
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

    End With

    ' Twelve items including the two placeholders, matching 3 columns by 4 rows.
    data.ColumnCount = 3
    data.RowCount = 4
    Return New ViewingProfile(data)

  End Function

  ''' <summary>
  ''' Fluoro variant of the DAP layout. The placeholders become per-pulse readings:
  ''' DoseAreaProductPerPulse for the DAP chamber and DosePerPulse for the diode. PulseRate replaces
  ''' FullWidthHalfMax, so all 12 cells hold real items.
  ''' </summary>
  Protected Overrides Function ProfileForDapDDAndDynalyzerFluro() As ViewingProfile

    Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
    With data.Items

      'Row 1
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
      'Row 2
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
      'Row 3
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
      ' This per-pulse DAP item fills the third column that the non-fluoro layout leaves Empty.
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
      'Row 4
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))

    End With

    data.ColumnCount = 3
    data.RowCount = 4
    Return New ViewingProfile(data)

  End Function

  ''' <summary>
  ''' Clamp variant with three columns. The row of kV peak-related values from the fluoro layouts is
  ''' dropped, and a final row of mA clamp readings is added. Both dose sensors report DosePermAs
  ''' instead of DosePerPulse.
  ''' </summary>
  Protected Overrides Function ProfileForICDDClampAndDynalyzer() As ViewingProfile

    Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
    With data.Items

      'Row 1
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
      'Row 2
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
      ' DosePermAs appears only in the clamp layouts, where the mA sensor is part of the
      ' combination.
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
      'Row3
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
      'Row4
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

    End With

    data.ColumnCount = 3
    data.RowCount = 4
    Return New ViewingProfile(data)

  End Function


  ''' <summary>
  ''' Fluoro clamp layout, widened to four columns so the dose rows can hold both DosePermAs and
  ''' DosePerPulse. That gives 16 cells in a 4 by 4 grid.
  ''' </summary>
  Protected Overrides Function ProfileForICDDClampAndDynalyzerFluro() As ViewingProfile

    Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
    With data.Items

      'Row 1
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
      ' Row 1 has only three real readings, so an Empty Null cell pads it to the four-column
      ' width.
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
      'Row 2
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
      'Row3
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
      'Row4
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))

    End With

    ' Four columns by four rows must match the 16 triples added, placeholder included. Returning
    ' to three columns would need three items removed so the rows regroup correctly.
    data.ColumnCount = 4
    data.RowCount = 4
    Return New ViewingProfile(data)

  End Function

  ''' <summary>
  ''' DAP clamp layout with three columns. The DAP row holds only product and rate, and the diode
  ''' row uses DosePermAs. The final row repeats the clamp and pulse-count arrangement of the ICDD
  ''' clamp layout.
  ''' </summary>
  Protected Overrides Function ProfileForDapDDClampAndDynalyzer() As ViewingProfile

    Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
    With data.Items

      'Row 1
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
      'Row 2
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
      ' Pads the DAP row to three cells so the diode readings begin at the start of row 3.
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
      'Row3
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
      'Row4
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

    End With

    data.ColumnCount = 3
    data.RowCount = 4
    Return New ViewingProfile(data)

  End Function


  ''' <summary>
  ''' Four-column fluoro clamp layout for the DAP chamber, with 16 cells. Rows 1 and 2 each need one
  ''' placeholder, because the DAP chamber has no mAs-based item in this layout.
  ''' </summary>
  Protected Overrides Function ProfileForDapDDClampAndDynalyzerFluro() As ViewingProfile

    Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
    With data.Items

      'Row 1
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
      ' First of two padding cells. Row 1 holds three real readings in a four-column grid.
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
      'Row 2
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
      ' Second padding cell. It fills the fourth column after the three DAP readings, keeping the
      ' diode row aligned to row 3.
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
      'Row3
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
      'Row4
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))

    End With

    ' The 4 by 4 grid holds the 14 real items plus 2 placeholders, which is 16 in all.
    data.ColumnCount = 4
    data.RowCount = 4
    Return New ViewingProfile(data)

  End Function

End Class
End Namespace
