' Builds the automatic viewing profile for each sensor combination as a fixed grid of measurement
' items. Every combination includes the DAP check except the ion chamber, diode and clamp one.
' Every override follows the same steps: create a ViewingProfileData under the inherited automatic
' name and GUID, append item type, sensor and DeviceType triples in a fixed order, then set the
' grid to three columns and three or four rows before wrapping it in a ViewingProfile. The methods
' share no state beyond those inherited constants, and each call builds a new profile. In every
' method the number of triples equals columns times rows, with Empty/Null triples filling any
' leftover cells.
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions.ItemTypes
Imports Talbelia.Devices.AccuGold.Definitions.Sensors

Namespace CommonTypes.Profiles
Partial Public Class MeasureViewProfileMapper
    Inherits ProfileMapper
#Region " Public & Protected Const : Automatic Profile"
#End Region

#Region " Automatic Profile "


    ''' <summary>
    ''' Nine measurements fill the 3 by 3 grid exactly, so no Empty padding is needed; Dose,
    ''' DoseRate and DosePermAs here all come from the Multi sensor rather than an ion chamber or
    ''' diode.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsClampAndDapCheck() As ViewingProfile
        Dim automaticProfileData As ViewingProfileData
        ' The name and GUID are the same inherited constants in every method, so profiles built
        ' here differ only by their items; New Guid parses the string and throws a FormatException
        ' if it is not in a valid GUID format.
        automaticProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With automaticProfileData.Items
            ' Each triple pairs an item type with the sensor it is read from and the DeviceType,
            ' so one item type can appear several times when it is sourced from different sensors.
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProduct, DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProductRate, DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(KVAverage, Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Dose, Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseRate, Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Current, mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(CurrentRate, mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DosePermAs, Multi, DeviceType))
        End With
        ' ColumnCount times RowCount is kept equal to the nine triples added above; adding or
        ' removing an item means adjusting these counts or padding with Empty/Null triples.
        automaticProfileData.ColumnCount = 3
        automaticProfileData.RowCount = 3
        Return New ViewingProfile(automaticProfileData)
    End Function

    ''' <summary>
    ''' This profile has no DAP check items; ten measurements plus two Empty/Null triples give 12,
    ''' which is 3 columns by 4 rows.
    ''' </summary>
    Protected Overrides Function ProfileForICDDAndClamp() As ViewingProfile
        Dim automaticProfileData As ViewingProfileData
        automaticProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With automaticProfileData.Items
            .Add(New MeasurementItemIdentifierTriple(Dose, IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseRate, IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Dose, DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseRate, DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Current, mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(CurrentRate, mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DosePermAs, IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(PulseRate, Sensors.Digitizer, DeviceType))
            ' These two placeholder triples bring the count from 10 to 12, so the items fill the
            ' four-row grid.
            .Add(New MeasurementItemIdentifierTriple(Empty, Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Empty, Null, DeviceType))
        End With
        automaticProfileData.ColumnCount = 3
        automaticProfileData.RowCount = 4
        Return New ViewingProfile(automaticProfileData)
    End Function

    ''' <summary>
    ''' Eight measurements plus one Empty/Null triple make nine for the 3 by 3 grid; the ion chamber
    ''' and the diode each contribute Dose and DoseRate.
    ''' </summary>
    Protected Overrides Function ProfileForICDDAndDapCheck() As ViewingProfile
        Dim automaticProfileData As ViewingProfileData
        automaticProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With automaticProfileData.Items
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProduct, DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProductRate, DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Dose, IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseRate, IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Dose, DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseRate, DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Empty, Null, DeviceType))
        End With
        automaticProfileData.ColumnCount = 3
        automaticProfileData.RowCount = 3
        Return New ViewingProfile(automaticProfileData)
    End Function

    ''' <summary>
    ''' Nine measurements with no padding: the DAP check, ion chamber and mA items fill 3 by 3, and
    ''' DosePermAs is taken from the ion chamber.
    ''' </summary>
    Protected Overrides Function ProfileForICClampAndDapCheck() As ViewingProfile
        Dim automaticProfileData As ViewingProfileData
        automaticProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With automaticProfileData.Items
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProduct, DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProductRate, DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Dose, IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseRate, IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Current, mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(CurrentRate, mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DosePermAs, IonChamber, DeviceType))
        End With
        automaticProfileData.ColumnCount = 3
        automaticProfileData.RowCount = 3
        Return New ViewingProfile(automaticProfileData)
    End Function

    ''' <summary>
    ''' DoseAreaProduct and its rate appear twice, once from DAPCheckPlus and once from DAPChamber,
    ''' told apart only by the sensor in the triple; one Empty triple rounds eight items up to nine.
    ''' </summary>
    Protected Overrides Function ProfileForDapDDAndDapCheck() As ViewingProfile
        Dim automaticProfileData As ViewingProfileData
        automaticProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With automaticProfileData.Items
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProduct, DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProductRate, DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProduct, DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProductRate, DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Dose, DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseRate, DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Empty, Null, DeviceType))
        End With
        automaticProfileData.ColumnCount = 3
        automaticProfileData.RowCount = 3
        Return New ViewingProfile(automaticProfileData)
    End Function

    ''' <summary>
    ''' Only seven measurements are listed, so two Empty/Null triples pad the list to the nine cells
    ''' of the 3 by 3 grid.
    ''' </summary>
    Protected Overrides Function ProfileForDapClampAndDapCheck() As ViewingProfile
        Dim automaticProfileData As ViewingProfileData
        automaticProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With automaticProfileData.Items
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProduct, DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProductRate, DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProduct, DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProductRate, DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Current, mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(CurrentRate, mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Empty, Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Empty, Null, DeviceType))
        End With
        automaticProfileData.ColumnCount = 3
        automaticProfileData.RowCount = 3
        Return New ViewingProfile(automaticProfileData)
    End Function

    ''' <summary>
    ''' DosePermAs is paired with DoseDiode, the only sensor supplying Dose in this profile; one
    ''' placeholder rounds eight items up to nine.
    ''' </summary>
    Protected Overrides Function ProfileForDDClampAndDapCheck() As ViewingProfile
        Dim automaticProfileData As ViewingProfileData
        automaticProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With automaticProfileData.Items
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProduct, DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProductRate, DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Dose, DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseRate, DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Current, mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(CurrentRate, mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DosePermAs, DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Empty, Null, DeviceType))
        End With
        automaticProfileData.ColumnCount = 3
        automaticProfileData.RowCount = 3
        Return New ViewingProfile(automaticProfileData)
    End Function
    ''' <summary>
    ''' Twelve measurements with no padding fill 3 by 4. The blank lines group the DAP check, ion
    ''' chamber, diode, ratio and Multi sensor items.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICDDAndDapCheck() As ViewingProfile
        Dim automaticProfileData As ViewingProfileData
        automaticProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With automaticProfileData.Items


            .Add(New MeasurementItemIdentifierTriple(DoseAreaProduct, DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProductRate, DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Duration, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(Dose, IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseRate, IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(TotalPulseCount, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(Dose, DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseRate, DoseDiode, DeviceType))

            ' The ratio item is filed under IonChamber as its sensor, not Multi; changing that
            ' sensor changes which triple the profile refers to.
            .Add(New MeasurementItemIdentifierTriple(DoseRatioICByAgms, IonChamber, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(KVAverage, Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Dose, Multi, DeviceType))
            ' HVL appears only in this profile and the next one, not in the Agms profile without
            ' an ion chamber.
            .Add(New MeasurementItemIdentifierTriple(HVL, Multi, DeviceType))

        End With
        ' RowCount rises to 4 because twelve triples are added; with 3 rows the grid would hold
        ' only nine.
        automaticProfileData.ColumnCount = 3
        automaticProfileData.RowCount = 4
        Return New ViewingProfile(automaticProfileData)
    End Function


    ''' <summary>
    ''' Also twelve measurements for 3 by 4. The previous method's diode Dose, diode DoseRate and
    ''' ratio items are replaced by Current, CurrentRate and ion chamber DosePermAs.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICClampAndDapCheck() As ViewingProfile
        Dim automaticProfileData As ViewingProfileData
        automaticProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With automaticProfileData.Items


            .Add(New MeasurementItemIdentifierTriple(DoseAreaProduct, DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseAreaProductRate, DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Duration, Sensors.Digitizer, DeviceType))


            .Add(New MeasurementItemIdentifierTriple(Dose, IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(DoseRate, IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(TotalPulseCount, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(KVAverage, Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(Dose, Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(HVL, Multi, DeviceType))


            .Add(New MeasurementItemIdentifierTriple(Current, mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(CurrentRate, mA, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(DosePermAs, IonChamber, DeviceType))

        End With
        ' Four rows match the twelve triples. The Multi items KVAverage, Dose and HVL come before
        ' the mA items here, whereas the previous method ends with them.
        automaticProfileData.ColumnCount = 3
        automaticProfileData.RowCount = 4
        Return New ViewingProfile(automaticProfileData)
    End Function


#End Region


End Class

End Namespace
