' Builds the automatic viewing profiles for six sensor setups that each pair Dynalyzer readings
' with a DLP chamber, as overrides of ProfileMapper members. Every method follows the same three
' steps. First it creates a ViewingProfileData under the automatic name and Guid. Then it appends
' a fixed list of MeasurementItemIdentifierTriple entries, each holding an item type, the sensor
' that supplies it and DeviceType. Finally it sets the grid size and wraps the data in a new
' ViewingProfile. No state is kept between calls, and in every method the number of entries added
' equals ColumnCount times RowCount.
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions
Namespace CommonTypes.Profiles

    Partial Public Class MeasureViewProfileMapper
        Inherits ProfileMapper

#Region "Constants"

#End Region

#Region "Methods"

        ''' <summary>
        ''' Produces sixteen entries for a four by four grid in four groups: Dynalyzer voltages and
        ''' duration; Multi and DLP chamber readings including per-pulse values; one padding entry;
        ''' then mA current and digitizer pulse figures.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPClampAndDynalyzerFluro() As ViewingProfile
            ' Build the data
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            ' Every method here passes the same AutomaticProfileName and AutomaticProfileGuid, so
            ' the profiles differ only in their entries and grid size. Entries are kept in the
            ' order they are added. The same item type may appear twice, for example KVAverage
            ' from both Dynalyzer and Multi, because the sensor in the triple tells them apart.
            With viewingProfileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' An Empty item on the Null sensor takes a slot without a reading, which keeps the
                ' entry count equal to the grid size.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                ' DoseLengthProductPerPulse appears only in the two methods whose names end in
                ' Fluro, together with the other per-pulse values.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

                ' Current and CurrentRate from the mA sensor appear only in the three methods with
                ' Clamp in their names.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            End With
            ' Position
            viewingProfileData.ColumnCount = 4
            ' Four columns by four rows give sixteen slots, which matches the sixteen entries
            ' above. To add an entry, replace an Empty one or change these counts.
            viewingProfileData.RowCount = 4
            ' Create profile
            Return New ViewingProfile(viewingProfileData)
        End Function

        ''' <summary>
        ''' Same grid and group layout as the Fluro clamp profile. The per-pulse entries are dropped
        ''' and Filtration, TubeAnode and TubeFilter from the Multi sensor take their places.
        ''' TotalPulseCount moves into the middle group, so the count stays at sixteen.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPClampAndDynalyzerMammo() As ViewingProfile
            ' Build the data
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' Padding slot, one of two in this method.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                ' Filtration comes from the Multi sensor here, next to HVL, in the same group as
                ' the DLP chamber readings.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' The tube anode and filter entries fill the last group, where the Fluro clamp
                ' profile shows digitizer pulse figures.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType))
            End With
            ' Position
            viewingProfileData.ColumnCount = 4
            ' Sixteen entries across four columns and four rows, including the two Empty padding
            ' entries.
            viewingProfileData.RowCount = 4
            ' Create profile
            Return New ViewingProfile(viewingProfileData)
        End Function

        ''' <summary>
        ''' The only profile with three columns. It has twelve entries and no Empty padding and no
        ''' mA readings. The DoseDiode sensor supplies dose, dose rate and the DD-to-AGMS ratio
        ''' alongside the DLP chamber values.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDDAndDynalyzer() As ViewingProfile
            ' Build the data
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                ' DoseRatioDDByAgms is read from the DoseDiode sensor, not from Multi, in every
                ' method that lists it.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            End With
            ' Position
            viewingProfileData.ColumnCount = 3
            ' Three columns by four rows give twelve slots, which the twelve entries fill exactly.
            ' Adding a thirteenth entry means changing one of these counts.
            viewingProfileData.RowCount = 4
            ' Create profile
            Return New ViewingProfile(viewingProfileData)
        End Function

        ''' <summary>
        ''' Sixteen entries with no padding. It extends the plain DD profile with PulseRate, DLP
        ''' chamber per-pulse output and DosePerPulse from both the DoseDiode and Multi sensors.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDDAndDynalyzerFluro() As ViewingProfile
            ' Build the data
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                ' DosePerPulse is listed here for DoseDiode and again for Multi; the sensor keeps
                ' the two entries distinct.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            End With
            ' Position
            viewingProfileData.ColumnCount = 4
            ' Sixteen entries fill four columns and four rows with no Empty slot left over.
            viewingProfileData.RowCount = 4
            ' Create profile
            Return New ViewingProfile(viewingProfileData)
        End Function

        ''' <summary>
        ''' Sixteen entries with a single Empty padding slot. Filtration sits among the DLP chamber
        ''' and DoseDiode readings, and TubeAnode and TubeFilter from Multi close the list.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDDAndDynalyzerMammo() As ViewingProfile
            ' Build the data
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' Padding slot, the only one in this method.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                ' Filtration from Multi is placed in the middle group here rather than with the
                ' other Multi entries at the end.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, DeviceType))

                ' The Multi dose is added before KVAverage here, unlike the other methods. Because
                ' entries keep their add order, these two swap places compared with the other
                ' profiles.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType))
            End With
            ' Position
            viewingProfileData.ColumnCount = 4
            ' Sixteen entries across four columns and four rows.
            viewingProfileData.RowCount = 4
            ' Create profile
            Return New ViewingProfile(viewingProfileData)
        End Function

        ''' <summary>
        ''' Sixteen entries with two Empty padding slots. It combines mA current readings with
        ''' DoseDiode dose, dose rate and DosePermAs. Unlike the other DD profiles, it omits the
        ''' DD-to-AGMS ratio.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDDClampAndDynalyzer() As ViewingProfile
            ' Build the data
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                ' DosePermAs from the DoseDiode sensor is listed only in this method, the only one
                ' that has both DoseDiode and mA entries.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' TotalPulseCount is grouped with the mA readings here instead of with the DLP
                ' chamber values.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                ' This trailing Empty entry brings the count from fifteen to sixteen to match the
                ' four by four grid.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With
            ' Position
            viewingProfileData.ColumnCount = 4
            ' Four columns by four rows give sixteen slots, matching the entries added, with two
            ' of them padding.
            viewingProfileData.RowCount = 4
            ' Create profile
            Return New ViewingProfile(viewingProfileData)
        End Function

#End Region

    End Class

End Namespace
