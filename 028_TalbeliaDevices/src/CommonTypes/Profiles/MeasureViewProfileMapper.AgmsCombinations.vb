' Builds the fixed automatic viewing profiles for AGMS measurements, with one override for each
' sensor combination: ion chamber (IC), DAP chamber, DD, their pairings, and current-clamp
' variants. Each override makes a new ViewingProfileData and adds the measurement items as type,
' sensor and device triples. It then sets a column and row count whose product matches the number
' of items added, and wraps the data in a ViewingProfile. The methods share no state of their own;
' they read only the inherited AutomaticProfileName, AutomaticProfileGuid and DeviceType, so each
' call returns a new, independent profile.
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Profiles
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
    Partial Public Class MeasureViewProfileMapper
        Inherits ProfileMapper

#Region "AGMS profiles generation"

        ''' <summary>
        ''' Provides Automatic profile (used during AGMS protocol measurements) with measured 
        ''' data items for IC AGMS devices.
        ''' </summary>
        ''' <returns>Automatic profile for IC AGMS</returns>
        Protected Overrides Function ProfileForAgmsIC() As ViewingProfile
            ' A new data object is built on every call, so changing a returned profile never
            ' affects later calls; the name and identifier come from inherited members shared with
            ' the other automatic profiles.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With data.Items
                ' Each triple pairs an item type with the sensor that measures it and the
                ' inherited DeviceType, so every item in this profile is tagged with this mapper's
                ' device type.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                ' Dose is added twice, once from Multi and once from IonChamber; the differing
                ' sensor makes these two distinct triples, and likewise for DoseRate below.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            End With
            ' Four columns by three rows gives 4 × 3 = 12 cells, exactly the twelve items added
            ' above; adding or removing an item means changing these counts to keep the product
            ' equal to the item count.
            data.ColumnCount = 4
            data.RowCount = 3
            ' The finished data is handed to the ViewingProfile constructor; nothing is added to
            ' it after this point.
            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Provides Automatic profile (used during AGMS protocol measurements) with measured 
        ''' data items for DAP AGMS devices.
        ''' </summary>
        ''' <returns>Automatic profile for DAP AGMS</returns>
        Protected Overrides Function ProfileForAgmsDAP() As ViewingProfile
            ' This uses the same name and identifier as the IC profile, so the two differ only in
            ' their item lists.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With data.Items
                ' The DAP chamber readings, area product and its rate, replace the IonChamber dose
                ' items of the IC profile and come first in the list.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                ' DosePerPulse takes the twelfth slot here, where the IC profile has KiloVoltPeak
                ' and Filtration placed differently, which keeps the count at twelve.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            End With
            ' 4 × 3 = 12 cells for twelve items, the same grid shape as the IC profile.
            data.ColumnCount = 4
            data.RowCount = 3
            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Provides Automatic profile (used during AGMS protocol measurements) with measured 
        ''' data items for IC AGMS devices with current clamp.
        ''' </summary>
        ''' <returns>Automatic profile for IC AGMS with current clamp</returns>
        Protected Overrides Function ProfileForAgmsICClamp() As ViewingProfile
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With data.Items
                ' Clamp variants start with KiloVoltPeak and drop HVL and PulseRate to make room
                ' for the mA sensor readings.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                ' Current from the mA sensor, together with CurrentRate and DosePermAs further
                ' down, are the items that only the clamp variants add.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
            End With
            ' The grid is three columns by four rows here, 3 × 4 = 12, which keeps the same twelve
            ' cells in a taller shape than the non-clamp profiles.
            data.ColumnCount = 3
            data.RowCount = 4
            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Provides Automatic profile (used during AGMS protocol measurements) with measured 
        ''' data items for DAP AGMS devices with current clamp.
        ''' </summary>
        ''' <returns>Automatic profile for DAP AGMS with current clamp</returns>
        Protected Overrides Function ProfileForAgmsDAPClamp() As ViewingProfile
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With data.Items
                ' Same layout as the IC clamp profile, except that the IonChamber dose and rate in
                ' the fourth and fifth slots are replaced by DAP chamber readings.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                ' DoseAreaProduct and its rate sit in the same positions that the IC clamp profile
                ' gives to the IonChamber dose items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
            End With
            ' 3 × 4 = 12 cells for twelve items, matching the IC clamp profile.
            data.ColumnCount = 3
            data.RowCount = 4
            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Provides Automatic profile (used during AGMS protocol measurements) with measured 
        ''' data items for IC/DD AGMS devices.
        ''' </summary>
        ''' <returns>Automatic profile for IC/DD AGMS</returns>
        Protected Overrides Function ProfileForAgmsICDD() As ViewingProfile
            ' The identifier here is a literal rather than AutomaticProfileGuid. New Guid parses
            ' the string and would throw a FormatException if it were malformed. The DAP/DD
            ' profile below uses the same literal, so those two share one identifier.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid("8D93C909-7667-476D-8518-8D2C881E1BAC"))
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                ' IonChamber and DoseDiode each contribute their own dose and rate items alongside
                ' the Multi ones, which gives three sources for Dose and three for DoseRate in one
                ' profile.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                ' The DoseDiode items are what set this combined profile apart from the plain IC
                ' profile.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            End With
            ' Three columns by four rows, 3 × 4 = 12, matches the twelve items in this combined
            ' profile.
            data.ColumnCount = 3
            data.RowCount = 4
            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Provides Automatic profile (used during AGMS protocol measurements) with measured 
        ''' data items for DAP/DD AGMS devices.
        ''' </summary>
        ''' <returns>Automatic profile for DAP/DD AGMS</returns>
        Protected Overrides Function ProfileForAgmsDAPDD() As ViewingProfile
            ' This is the same literal identifier as the IC/DD profile, not AutomaticProfileGuid.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid("8D93C909-7667-476D-8518-8D2C881E1BAC"))
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                ' Only these two DAP chamber items differ from the IC/DD profile; they take the
                ' slots where the IonChamber dose and rate sit there.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            End With
            ' 3 × 4 = 12 cells for twelve items, the same shape as the IC/DD profile.
            data.ColumnCount = 3
            data.RowCount = 4
            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Provides Automatic profile (used during AGMS protocol measurements) with measured 
        ''' data items for DD AGMS devices.
        ''' </summary>
        ''' <returns>Automatic profile for DD AGMS</returns>
        Protected Overrides Function ProfileForAgmsDD() As ViewingProfile
            ' This uses the shared AutomaticProfileGuid again, unlike the two combined DD profiles
            ' above.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                ' The item order follows the IC profile, with DoseDiode taking the place of
                ' IonChamber in both the dose and dose-rate slots.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            End With
            ' 4 × 3 = 12 cells for twelve items, the same grid as the IC and DAP profiles.
            data.ColumnCount = 4
            data.RowCount = 3
            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Provides Automatic profile (used during AGMS protocol measurements) with measured 
        ''' data items for DD AGMS devices with current clamp.
        ''' </summary>
        ''' <returns>Automatic profile for DD AGMS with current clamp</returns>
        Protected Overrides Function ProfileForAgmsDDClamp() As ViewingProfile
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                ' As in the other clamp profiles, the mA sensor supplies Current and CurrentRate.
                ' Unlike them, this one has no Duration, Filtration or DosePermAs.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                ' The DoseDiode dose and rate sit where the IC clamp profile places its IonChamber
                ' readings.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                ' This is the last of only nine items, the shortest list in this region.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            End With
            ' Three by three gives 3 × 3 = 9 cells, matching the nine items; this is the only
            ' profile here with a nine-cell grid.
            data.ColumnCount = 3
            data.RowCount = 3
            ' It is wrapped the same way as the others, so callers of the base mapper receive the
            ' same ViewingProfile type whatever the item count.
            Return New ViewingProfile(data)
        End Function
#End Region

    End Class

End Namespace
