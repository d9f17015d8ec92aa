' Builds the automatic measurement-view layouts for the AGMS and Dynalyzer combinations, each as a
' grid of measurement items. All six methods follow the same steps: create a ViewingProfileData
' under the shared automatic name and Guid, append one MeasurementItemIdentifierTriple per grid
' cell, set the column and row counts, and wrap the data in a ViewingProfile. The variants differ
' by exam type (general, fluoroscopy, mammography) and by whether mA clamp readings are shown. No
' state is kept between calls, and every call returns a newly built profile.
Imports Obdedex.MeasurementFramework.Profiles
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Constants
Imports System.Guid
Imports Obdedex.MeasurementFramework.Types


Namespace CommonTypes.Profiles

Partial Public Class MeasureViewProfileMapper
    Inherits ProfileMapper


#Region "Constants"

#End Region

#Region "Methods"

    ''' <summary>
    ''' General layout with 3 columns by 4 rows. Eleven readings plus one Empty placeholder give 12
    ''' entries, which matches 3 × 4. Overrides a ProfileMapper member, so the signature must stay
    ''' as it is.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsAndDynalyzer() As ViewingProfile
        ' All six variants use the same AutomaticProfileName and AutomaticProfileGuid, so the
        ' profiles are told apart by their contents rather than by identity.
        Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        ' Each triple pairs an item type with the sensor that supplies it and the mapper's
        ' DeviceType. Dynalyzer supplies the kV readings, Digitizer supplies timing and pulse
        ' values, and Multi supplies dose, HVL and filtration. Entries are appended in list order,
        ' and the trailing comments record the row and column each one is meant to fill.
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType)) 'line 1, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType)) 'line 1, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType)) 'line 1, col 3
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType)) 'line 2, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType)) 'line 2, col 2
            ' An Empty item with the Null sensor fills a cell without showing a reading. This
            ' keeps the entry count equal to the grid size.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType)) 'line 2, col 3
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType)) 'line 3, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType)) 'line 3, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType)) 'line 3, col 3
            ' KVAverage appears a second time, this time from the Multi sensor. The sensor field
            ' is what keeps it distinct from the Dynalyzer KVAverage in the first row.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType)) 'line 4, col 1. added 10/10/13
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType)) 'line 4, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType)) 'line 4, col 3. Changed from KVFiltration (7/10/13)

        End With

        ' The grid size is set separately from the item list, so adding or removing an entry means
        ' updating these counts as well. Here 3 × 4 = 12 matches the 12 entries above.
        data.ColumnCount = 3
        data.RowCount = 4


        ' The fully populated data is passed into the ViewingProfile constructor only after the
        ' items and counts have been set.
        Return New ViewingProfile(data)
    End Function


    ''' <summary>
    ''' Fluoroscopy layout. It adds DosePerPulse and PulseRate to the standard readings and widens the
    ''' grid to four columns so the sixteen items fill 4 × 4 cells.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsAndDynalyzerFluro() As ViewingProfile
        Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType)) 'line 1, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType)) 'line 1, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType)) 'line 1, col 3
            ' One of three Empty placeholders in this layout. Thirteen readings plus three blanks
            ' give the 16 entries a 4 × 4 grid needs.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType)) 'line 2, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType)) 'line 2, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType)) 'line 2, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType)) 'line 2, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType)) 'line 2, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType)) 'line 3, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType)) 'line 3, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType)) 'line 3, col 3
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType)) 'line 4, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType)) 'line 4, col 1. added 10/10/13
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType)) 'line 4, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType)) 'line 4, col 3. Changed from KVFiltration (7/10/13)
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType)) 'line 4, col 3
        End With

        ' 4 × 4 = 16, matching the sixteen entries above. Keeping three columns here would leave
        ' four entries beyond a 12-cell grid.
        data.ColumnCount = 4
        data.RowCount = 4


        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Mammography layout, also 4 × 4. It keeps the general readings and adds TubeAnode and
    ''' TubeFilter in place of DosePerPulse and PulseRate.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsAndDynalyzerMammo() As ViewingProfile
        Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType)) 'line 1, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType)) 'line 1, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType)) 'line 1, col 3
            ' First of three Empty placeholders in this method. With the thirteen readings they
            ' make up the sixteen cells.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType)) 'line 2, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType)) 'line 2, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType)) 'line 2, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType)) 'line 2, col 3
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType)) 'line 2, col 4
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType)) 'line 3, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType)) 'line 3, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType)) 'line 3, col 3
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType)) 'line 3, col 4
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType)) 'line 4, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType)) 'line 4, col 2
            ' TubeAnode and TubeFilter come from the Multi sensor, like the other tube and
            ' beam-quality values in this file.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType)) 'line 4, col 3
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType)) 'line 4, col 4
        End With

        ' The sixteen entries fill the 4 × 4 grid exactly, with no placeholder at the end.
        data.ColumnCount = 4
        data.RowCount = 4


        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Clamp variant of the general layout. HVL, Filtration and TotalPulseCount are dropped, and a
    ''' row of mA clamp readings is added, still giving 12 entries for a 3 × 4 grid.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsClampAndDynalyzer() As ViewingProfile
        Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType)) 'line 1, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType)) 'line 1, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType)) 'line 1, col 3
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType)) 'line 2, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType)) 'line 2, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType)) 'line 2, col 3
            ' In the clamp layouts the Multi KVAverage is moved to the start of the third row
            ' instead of the fourth, ahead of Dose and DoseRate.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType)) 'line 3,col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType)) 'line 3, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType)) 'line 3, col 3
            ' Current and CurrentRate come from the mA sensor. This is the only sensor used just
            ' by the clamp variants. DosePermAs on the next lines is reported by Multi.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType)) 'line 4, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType)) 'line 4, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType)) 'line 4, col 3
        End With

        ' Twelve entries at 3 × 4 leave no spare cell, so any new reading here needs a wider grid
        ' or a replaced entry.
        data.ColumnCount = 3
        data.RowCount = 4


        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Clamp variant of the fluoroscopy layout. It combines pulse readings from the Digitizer with
    ''' the mA clamp row and DosePerPulse on a 4 × 4 grid.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsClampAndDynalyzerFluro() As ViewingProfile

        Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType)) 'line 1, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType)) 'line 1, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType)) 'line 1, col 3
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType)) 'line 2, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType)) 'line 2, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType)) 'line 2, col 2
            ' TotalPulseCount and PulseRate move up into the second and third rows, leaving the
            ' last row for dose-per-pulse and the clamp values.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType)) 'line 2, col 3 ' added
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType)) 'line 3,col 1. added
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType)) 'line 3,col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType)) 'line 3, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType)) 'line 3, col 3
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType)) 'line 4, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType)) 'line 4, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType)) 'line 4, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType)) 'line 4, col 3
            ' Without this entry the list would hold 15 items for 16 cells.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType)) 'line 4, col 3. blank so KVAverage shows above

        End With

        ' 4 × 4 = 16 entries: fourteen readings plus two Empty placeholders.
        data.ColumnCount = 4
        data.RowCount = 4


        Return New ViewingProfile(data)

    End Function

    ''' <summary>
    ''' Clamp variant of the mammography layout. Here all sixteen cells hold readings, with no Empty
    ''' placeholder after the first one on row two.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsClampAndDynalyzerMammo() As ViewingProfile
        Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType)) 'line 1, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType)) 'line 1, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType)) 'line 1, col 3
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType)) 'line 2, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType)) 'line 2, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType)) 'line 2, col 2
            ' Filtration takes the cell after FullWidthHalfMax here, and TotalPulseCount follows
            ' it, so together they fill the rest of the second row.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType)) 'line 2, col 3 ' changed from KVAverage
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType)) 'line 2, col 4
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType)) ' line 3, col 1 ' added
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType)) 'line 3, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType)) 'line 3, col 3
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType)) 'line 3, col 4
            ' The clamp readings share the last row with TubeAnode and TubeFilter, which are kept
            ' from the non-clamp mammography layout.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType)) 'line 4, col 1
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType)) 'line 4, col 2
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType)) 'line 4, col 3
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType)) 'line 4, col 4
        End With

        ' Sixteen entries against a 4 × 4 grid, the same size as the other fluoroscopy and
        ' mammography layouts.
        data.ColumnCount = 4
        data.RowCount = 4


        Return New ViewingProfile(data)
    End Function

#End Region

End Class
End Namespace
