' Builds fixed measurement-display layouts, one per combination of connected sensors, for the
' profile mapper. Each method creates a fresh ViewingProfileData under the shared automatic
' profile name and GUID. It then appends identifier triples in display order, each pairing a
' measured quantity with the sensor that supplies it and the current DeviceType. Finally it sets
' the grid dimensions and wraps the data in a new ViewingProfile. The methods only read
' AutomaticProfileName, AutomaticProfileGuid and DeviceType, so they can be called in any order,
' and every call returns a new object.
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles

    Partial Public Class MeasureViewProfileMapper
        Inherits ProfileMapper

#Region " Constants "

#End Region

#Region " Protected Methods "

        ''' <summary>
        '''   Creates a <see cref="ViewingProfile" /> for AG/MS and <see cref="ComponentOptions.DAP" /> and <see cref="ComponentOptions.DeltaV" /> and <see cref="ComponentOptions.Clamp" />.
        ''' </summary>
        Protected Overrides Function ProfileForAmgsDapDDAndClamp() As ViewingProfile

            ' Every layout here starts from the same automatic name and GUID, so they share one
            ' identity and differ only in their items and grid size. New Guid throws a
            ' FormatException if AutomaticProfileGuid is not a valid GUID string.
            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            ' Items are appended in display order, so the position of each Add decides which cell
            ' a value lands in. Moving a line moves that value on screen.
            With profileData.Items
                ' Row 1
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                ' The rate comes from the same DAPChamber sensor as the accumulated DAP beside it,
                ' so the pair describes one source.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                ' Duration, and later the total pulse count, come from the Digitizer rather than
                ' from any dose sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' Row 2
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                ' Diode dose and dose rate share a row, and pulse count completes the three cells.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' Row 3
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.[Multi], DeviceType))
                ' ItemTypes.Dose appears a second time here; the sensor in the triple is what
                ' keeps this cell distinct from the diode dose. The brackets are only VB
                ' identifier escaping, so Sensors.[Multi] and Sensors.Multi name the same member.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.[Multi], DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.[Multi], DeviceType))
                ' Row 4
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                ' Current and its rate both come from the mA sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' In this layout dose per mAs is taken from the DoseDiode.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
            End With
            ' Set column/row count
            profileData.ColumnCount = 3
            ' Three columns by four rows gives 12 cells, matching the 12 items added above. The
            ' counts and the item list must be kept in step when either changes.
            profileData.RowCount = 4

            ' The counts are set before the data is passed to ViewingProfile, so the profile is
            ' built from the finished layout.
            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        '''   Creates a <see cref="ViewingProfile" /> for AG/MS and <see cref="ComponentOptions.DAP" /> and <see cref="ComponentOptions.DeltaV" /> and <see cref="ComponentOptions.DAPCheck" />.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapDDAndDapCheck() As ViewingProfile

            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            ' Both DAP sources are shown: the DAPCheckPlus pair fills the first row and the
            ' DAPChamber pair follows, with the sensor telling the two apart.
            With profileData.Items
                ' Row 1
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' Row 2
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                ' Groups no longer align with sensors here. The diode dose ends row 2 and its rate
                ' opens row 3, because slots are filled strictly in sequence.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                ' Row 3
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' The Multi-sensor kV starts at the end of row 3, and its dose and HVL continue
                ' into row 4.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.[Multi], DeviceType))
                ' Row 4
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.[Multi], DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.[Multi], DeviceType))
                ' Eleven real items leave one of the 3 × 4 = 12 cells unused, so an Empty item on
                ' the Null sensor fills the last slot.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With
            ' Set column/row count
            profileData.ColumnCount = 3
            ' The grid has 12 cells, the last being the Empty pad.
            profileData.RowCount = 4

            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        '''   Creates a <see cref="ViewingProfile" /> for AG/MS and <see cref="ComponentOptions.DAP" /> and <see cref="ComponentOptions.Clamp" /> and <see cref="ComponentOptions.DAPCheck" />.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapClampAndDapCheck() As ViewingProfile

            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            ' This layout has no DoseDiode items, so the Multi-sensor readings move up to follow
            ' the two DAP pairs.
            With profileData.Items
                ' Row 1
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' Row 2
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                ' kV average closes row 2, and the Multi dose and HVL open row 3.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.[Multi], DeviceType))
                ' Row 3
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.[Multi], DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.[Multi], DeviceType))
                ' The mA current ends row 3, and its rate starts row 4.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                ' Row 4
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' Dose per mAs comes from Sensors.Multi here, the only sensor supplying Dose in
                ' this layout.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
                ' Eleven real items plus this Empty pad fill the 12 cells of the 3 × 4 grid.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With
            ' Set column/row count
            profileData.ColumnCount = 3
            profileData.RowCount = 4

            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        '''   Creates a <see cref="ViewingProfile" /> for AG/MS, <see cref="ComponentOptions.DeltaV" /> and <see cref="ComponentOptions.Clamp" /> and <see cref="ComponentOptions.DAPCheck" />.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDDClampAndDapCheck() As ViewingProfile

            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            ' Only the DAPCheckPlus sensor supplies DAP in this layout; no DAPChamber items
            ' appear.
            With profileData.Items
                ' Row 1
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' Row 2
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.[Multi], DeviceType))
                ' Multi-sensor kV, dose and HVL fill row 2 as one complete group of three.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.[Multi], DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.[Multi], DeviceType))
                ' Row 3
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                ' Diode dose, diode rate and pulse count make up row 3.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' Row 4
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' Dose per mAs again comes from the DoseDiode.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
            End With
            ' Set column/row count
            profileData.ColumnCount = 3
            ' Twelve real items exactly fill 3 × 4, so no Empty pad is needed.
            profileData.RowCount = 4

            Return New ViewingProfile(profileData)
        End Function

        ''' <summary>
        '''   Creates a <see cref="ViewingProfile" /> for ICD and <see cref="ComponentOptions.Clamp" /> and <see cref="ComponentOptions.DAPCheck" />.
        ''' </summary>
        Protected Overrides Function ProfileForICDDClampAndDapCheck() As ViewingProfile

            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            ' Each labelled group is three consecutive Adds, the same size as ColumnCount.
            With profileData.Items
                ' Column 1
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' Column 2
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                ' The ion chamber supplies its own dose, rate and dose per mAs.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
                ' Column 3
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                ' The diode trio repeats the same three quantities. Identical ItemTypes stay
                ' separate because the sensor differs.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
                ' Row 4
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' Pulse count ends the list, bringing it to 12 items for the 3 × 4 grid with no
                ' padding.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            End With
            ' Set column/row count
            profileData.ColumnCount = 3
            profileData.RowCount = 4
            ' Returns a new ViewingProfile built from the completed data.
            Return New ViewingProfile(profileData)

        End Function

        ''' <summary>
        '''   Creates a <see cref="ViewingProfile" /> for DAP and DeltaV and Clamp and DAPCheck.
        ''' </summary>
        Protected Overrides Function ProfileForDapDDClampAndDapCheck() As ViewingProfile

            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            ' This layout has no Multi-sensor items, so no kV average or HVL is shown.
            With profileData.Items
                ' Row 1
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' Row 2 
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                ' Diode dose ends row 2, and its rate and dose per mAs open row 3.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                ' Row 3
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
                ' The mA current closes row 3, and its rate opens row 4.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                ' Row 4
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' Eleven real items plus this Empty pad give the 12 cells of 3 × 4.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With
            ' Set column/row count
            profileData.ColumnCount = 3
            profileData.RowCount = 4
            ' Returns a new ViewingProfile built from the completed data.
            Return New ViewingProfile(profileData)

        End Function

        ''' <summary>
        '''   Creates a <see cref="ViewingProfile" /> for AG/MS and IC and DeltaV and Clamp and DAPCheck.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICDDClampAndDapCheck() As ViewingProfile

            Dim profileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            ' This is the largest layout: five groups of three plus one Empty item make 16
            ' entries.
            With profileData.Items
                ' Row 1
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' Row 2 
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                ' Ion chamber and diode each contribute dose, rate and dose per mAs, as in the ion
                ' chamber layout above.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
                ' Row 3
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
                ' Row 4
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                ' The Multi trio of kV average, dose and HVL follows the two dose-sensor trios.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                ' Row 5
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' The mA pair and pulse count form the last full group of three before the Empty
                ' pad.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' Row 6
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With
            ' Set column/row count
            profileData.ColumnCount = 4
            ' Four columns by four rows gives 16 cells, matching the 15 real items plus the Empty
            ' pad. Since each grid line holds four cells, the Row comments mark groups of three
            ' Adds rather than grid lines.
            profileData.RowCount = 4
            ' Returns a new ViewingProfile built from the 16-item data.
            Return New ViewingProfile(profileData)

        End Function

#End Region

    End Class


End Namespace
