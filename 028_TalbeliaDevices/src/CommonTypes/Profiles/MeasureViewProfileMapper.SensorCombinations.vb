Imports Obdedex.MeasurementFramework.Profiles
Imports System.Collections.ObjectModel
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles
Partial Public Class MeasureViewProfileMapper
    Inherits ProfileMapper



#Region "AgMs"
    Protected Overrides Function ProfileForAgmsClamp() As ViewingProfile
        ' All the methods in this file create their data with the same AutomaticProfileName and
        ' the Guid parsed from AutomaticProfileGuid. The profiles they return therefore share one
        ' name and id, and differ only in their items and grid size. New Guid(String) throws
        ' FormatException if that string is not in a GUID format, so every method here would fail
        ' on it in the same way.
        Dim vpd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        ' The trailing tags number each entry as row.column in insertion order, three to a row.
        ' The index is row × 3 + column, so '3.2' is 3 × 3 + 2 = 11, the twelfth entry. Inserting
        ' or removing an entry moves every later one to another cell.
        Dim v As Collection(Of MeasurementItemIdentifierTriple) = vpd.Items

        'Add the items to the profile
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))       '0.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))            '0.1
        ' The sensor field picks the source. Current readings come from the mA clamp, while kV,
        ' dose, filtration and HVL come from the multi-sensor.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))                '0.2

        ' Index 3 is 1 × 3 + 0, so KVPPV lands directly under KVAverage at 0.0. Rows 0 and 1 stack
        ' related readings in one column: KVAverage over KVPPV, Dose over DoseRate and Current
        ' over CurrentRate.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))               '1.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))        '1.1
        ' CurrentRate is index 5, cell 1.2, under Current at 0.2. Both carry Sensors.mA, so the
        ' clamp supplies the whole right-hand column of the first two rows.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))          '1.2

        ' In every profile here, Duration, TotalPulseCount, PulseRate, AirPressure and the trigger
        ' items come from the Digitizer, whichever chamber is attached.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))     '2.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))         '2.1
        ' DosePermAs is listed under Multi rather than mA, even though Current comes from the
        ' clamp. The item type and sensor together name the reading, so moving it to mA would make
        ' it a different entry.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))        '2.2

        ' In rows 2 and 3 the Digitizer items take column 0, Duration at 2.0 and TotalPulseCount
        ' at 3.0, with PulseRate following at 3.1.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType)) '3.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))       '3.1
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))                 '3.2

        ' Twelve entries fill 3 columns × 4 rows exactly.
        vpd.ColumnCount = 3
        vpd.RowCount = 4

        ' The ViewingProfile is built from vpd only after ColumnCount and RowCount are set, so the
        ' counts it is given match the item list filled above.
        Return New ViewingProfile(vpd)
    End Function

#End Region


    ''' <summary>
    ''' Ion chamber alone, with no clamp items. Temperature comes from the chamber, while
    ''' AirPressure comes from the Digitizer.
    ''' </summary>
    Protected Overrides Function ProfileForIC() As ViewingProfile
        Dim vpd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Dim v As Collection(Of MeasurementItemIdentifierTriple) = vpd.Items

        ' With the ion chamber alone, every dose reading is listed under Sensors.IonChamber and no
        ' Multi or mA item appears.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))        '0.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))    '0.1

        ' Row 1 is taken wholly by Digitizer items, index 3 to 5. Duration, TotalPulseCount and
        ' PulseRate sit together here instead of being spread over rows as in ProfileForAgmsClamp.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))     '1.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType)) '1.1
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))   '1.2

        ' DosePerPulse is index 6 and opens row 2 at 2.0, in column 0 below Dose at 0.0.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType)) '2.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.IonChamber, DeviceType))    '2.1
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.AirPressure, Sensors.Digitizer, DeviceType))   '2.2

        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, DeviceType))

        vpd.ColumnCount = 3
        vpd.RowCount = 3

        Return New ViewingProfile(vpd)
    End Function

    ''' <summary>
    ''' The DAP chamber alone shows area-dose items. PulseRate sits at 0.2 here, where the other
    ''' layouts put Duration.
    ''' </summary>
    Protected Overrides Function ProfileForDAP() As ViewingProfile
        Dim vpd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Dim v As Collection(Of MeasurementItemIdentifierTriple) = vpd.Items

        ' DoseAreaProduct and its rate come from the DAP chamber and take the same cells, 0.0 and
        ' 0.1, that Dose and DoseRate take in ProfileForIC.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))           '0.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))       '0.1
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))                  '0.2

        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))                   '1.0
        ' DosePerPulse is listed under the DAP chamber and sits at 1.1 here, rather than at 2.0 as
        ' in ProfileForIC.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DAPChamber, DeviceType))              '1.1
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))             '1.2

        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.DAPChamber, DeviceType))                 '2.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.AirPressure, Sensors.Digitizer, DeviceType))                '2.1
        ' TriggerLevel is index 8 (2 × 3 + 2), the last of the nine cells of the 3 × 3 grid, so
        ' this list fills the grid exactly.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, DeviceType))   '2.2

        vpd.ColumnCount = 3
        vpd.RowCount = 3

        Return New ViewingProfile(vpd)
    End Function

    ''' <summary>
    ''' Ion chamber plus dose diode. Dose, DoseRate and DosePerPulse each appear twice, once per
    ''' sensor. Entries differ only by their whole triple, so changing just the sensor of one makes
    ''' it a copy of the other.
    ''' </summary>
    Protected Overrides Function ProfileForICDD() As ViewingProfile
        Dim vpd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Dim v As Collection(Of MeasurementItemIdentifierTriple) = vpd.Items

        ' Row 0 holds the chamber readings and row 1 the diode readings in the same columns, Dose
        ' in column 0 and DoseRate in column 1, so the two sensors' values line up vertically.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))      '0.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))    '0.1
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))  '0.2

        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))   '1.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))       '1.1
        ' The diode-to-chamber ratio is listed under the DoseDiode sensor, not under IonChamber.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByIC, Sensors.DoseDiode, DeviceType))      '1.2

        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))  '2.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))   '2.1
        ' The chamber's DosePerPulse at 2.2 and the diode's at 3.2 share column 2. This keeps the
        ' two sensors stacked, as they are in rows 0 and 1.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))         '2.2

        ' Of the methods in this file, only this one lists TriggerSensor. It sits with
        ' TriggerLevel in row 3, and both come from the Digitizer.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerSensor, Sensors.Digitizer, DeviceType))       '3.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, DeviceType))   '3.1
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))  '3.2

        vpd.ColumnCount = 3
        vpd.RowCount = 4

        Return New ViewingProfile(vpd)
    End Function

    ''' <summary>
    ''' Six entries fill 3 × 2, so no pulse rate or environment row is shown for this pair.
    ''' </summary>
    Protected Overrides Function ProfileForDAPDD() As ViewingProfile
        Dim vpd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Dim v As Collection(Of MeasurementItemIdentifierTriple) = vpd.Items

        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))               '0.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))           '0.1
        ' Duration takes 0.2 here, as it does in the clamp layouts, while ProfileForDAP puts
        ' PulseRate in that cell.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))                       '0.2

        ' The diode's Dose and DoseRate fill row 1 below the DAP pair. Columns 0 and 1 each hold
        ' one DAP-chamber reading over one diode reading, and column 2 holds the Digitizer items.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))                        '1.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))                    '1.1
        ' TotalPulseCount is index 5, cell 1.2, the last of the six cells. Adding a seventh entry
        ' means RowCount has to rise to 3 as well.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))                '1.2

        vpd.ColumnCount = 3
        vpd.RowCount = 2

        Return New ViewingProfile(vpd)
    End Function

    ''' <summary>
    ''' Rows 0 and 1 here match the first two rows of ProfileForDDAndClampFluro, so a change to one
    ''' usually belongs in the other too.
    ''' </summary>
    Protected Overrides Function ProfileForDDAndClamp() As ViewingProfile
        Dim vpd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Dim v As Collection(Of MeasurementItemIdentifierTriple) = vpd.Items

        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))         '0.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))     '0.1
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))   '0.2

        ' The clamp pair is written CurrentRate then Current here. That is the reverse of
        ' ProfileForAgmsClamp, which puts Current in row 0 and CurrentRate in row 1.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))    '1.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))        '1.1
        ' DosePermAs is listed under DoseDiode, the dose source of this pair, and not under mA.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))        '1.2

        vpd.ColumnCount = 3
        vpd.RowCount = 2

        Return New ViewingProfile(vpd)
    End Function

    ''' <summary>
    ''' Ion chamber with the mA clamp. Rows 0 and 1 repeat the ProfileForDDAndClamp layout with
    ''' IonChamber in place of DoseDiode. Row 2 adds TotalPulseCount, PulseRate and CurrentPerPulse,
    ''' so nine entries fill 3 × 3.
    ''' </summary>
    Protected Overrides Function ProfileForICAndClamp() As ViewingProfile
        Dim vpd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Dim v As Collection(Of MeasurementItemIdentifierTriple) = vpd.Items

        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))      '0.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))    '0.1
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))  '0.2

        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))    '1.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))       '1.1
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))       '1.2

        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))   '2.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))   '2.1
        ' CurrentPerPulse takes 2.2 here. ProfileForICAndClampFluro puts DosePerPulse in that cell
        ' and moves CurrentPerPulse down to 3.0.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulse, Sensors.mA, DeviceType)) '2.2

        vpd.ColumnCount = 3
        vpd.RowCount = 3

        Return New ViewingProfile(vpd)
    End Function

    ''' <summary>
    ''' DAP chamber with the mA clamp, laid out like ProfileForDDAndClamp in the six cells of a 3 ×
    ''' 2 grid. Row 0 holds the DAP pair and Duration, and row 1 holds the clamp pair and
    ''' DoseAreaProductPermAs.
    ''' </summary>
    Protected Overrides Function ProfileForDAPAndClamp() As ViewingProfile
        Dim vpd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Dim v As Collection(Of MeasurementItemIdentifierTriple) = vpd.Items

        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))               '0.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))           '0.1
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))                   '0.2

        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))                   '1.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))                       '1.1
        ' The per-mAs reading here is DoseAreaProductPermAs from the DAP chamber. It takes the 1.2
        ' cell that DosePermAs takes in the other clamp layouts.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAs, Sensors.DAPChamber, DeviceType))        '1.2

        vpd.ColumnCount = 3
        vpd.RowCount = 2

        Return New ViewingProfile(vpd)
    End Function


    ''' <summary>
    ''' This adds a pulse row (count, rate, dose per pulse) to the ProfileForDDAndClamp layout,
    ''' which is why RowCount is 3 instead of 2.
    ''' </summary>
    Protected Overrides Function ProfileForDDAndClampFluro() As ViewingProfile
        Dim vpd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Dim v As Collection(Of MeasurementItemIdentifierTriple) = vpd.Items

        ' Rows 0 and 1 are the same six triples, in the same order, as in ProfileForDDAndClamp.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))         '0.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))     '0.1
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))   '0.2

        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))    '1.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))        '1.1
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))        '1.2

        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))         '2.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))          '2.1
        ' The diode's DosePerPulse is index 8 (2 × 3 + 2), the last of nine cells, so this list
        ' fills the 3 × 3 grid exactly.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))       '2.2

        vpd.ColumnCount = 3
        vpd.RowCount = 3

        Return New ViewingProfile(vpd)
    End Function

    ''' <summary>
    ''' These are ten readings, one more than three rows hold, so CurrentPerPulse opens a fourth
    ''' row.
    ''' </summary>
    Protected Overrides Function ProfileForICAndClampFluro() As ViewingProfile
        Dim vpd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        Dim v As Collection(Of MeasurementItemIdentifierTriple) = vpd.Items

        ' Rows 0 to 2 match ProfileForDDAndClampFluro with IonChamber in place of DoseDiode. Only
        ' CurrentPerPulse and the padding entries differ.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))         '0.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))     '0.1
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))   '0.2

        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))    '1.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))        '1.1
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))        '1.2

        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))    '2.0
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))      '2.1
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))      '2.2
        ' CurrentPerPulse is index 9 (3 × 3 + 0), the first cell of row 3.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulse, Sensors.mA, DeviceType))      '3.0

        ' The two Empty entries with Sensors.Null pad row 3, so the list holds 3 × 4 = 12 entries,
        ' one per cell. Without them, cells 3.1 and 3.2 have no entry.
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))       '3.1
        v.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))       '3.2

        vpd.ColumnCount = 3
        vpd.RowCount = 4

        Return New ViewingProfile(vpd)
    End Function

End Class
End Namespace
