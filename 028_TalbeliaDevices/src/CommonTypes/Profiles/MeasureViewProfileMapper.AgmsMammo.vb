' Builds fixed measurement-display layouts for mammography setups that pair the Multi sensor with
' other sensors: ion chamber, DAP chamber, dose diode, current clamp, and some combinations of
' these. Each override creates a ViewingProfileData under the shared AutomaticProfileName and
' AutomaticProfileGuid. It then appends MeasurementItemIdentifierTriple entries of item type,
' sensor and DeviceType, sets a column and row count, and wraps the result in a new
' ViewingProfile. The methods keep no state of their own beyond those inherited members, so they
' can be called in any order. In every method the item count equals ColumnCount times RowCount,
' with one Empty/Null entry added where the readings fall one short.
Option Explicit On

Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
  Partial Public Class MeasureViewProfileMapper
    Inherits ProfileMapper

#Region "Variables"
#End Region

    ''' <summary>
    ''' Twelve readings fill the 4 x 3 grid with no padding. Dose and DoseRate each appear twice,
    ''' once from Multi and once from IonChamber, so only the sensor part of the triple tells those
    ''' entries apart.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICMammo() As ViewingProfile

      ' New Guid parses the AutomaticProfileGuid string and throws FormatException if it is not in
      ' a valid GUID format. Every method here uses the same name and GUID, so profiles built by
      ' different methods share that identity and differ only in their items and grid shape.
      Dim viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      With viewingProfileData.Items
        ' Items are appended in call order, so reordering these Add calls changes the order of
        ' readings in the profile's item list.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        ' The ratio item is paired with IonChamber, not Multi; the dose diode profile pairs its
        ' counterpart, DoseRatioDDByAgms, with DoseDiode in the same slot.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioICByAgms, Sensors.IonChamber, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
      End With
      ' 4 columns x 3 rows = 12 slots, matching the twelve Add calls above.
      viewingProfileData.ColumnCount = 4
      viewingProfileData.RowCount = 3
      Return New ViewingProfile(viewingProfileData)

    End Function

    ''' <summary>
    ''' Follows the ion chamber layout with DAPChamber items in its place. DoseAreaProduct and
    ''' DoseAreaProductRate replace the second Dose and DoseRate, and there is no ratio item, which
    ''' leaves 11 readings.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDAPMammo() As ViewingProfile

      Dim viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      With viewingProfileData.Items
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        ' This Empty entry with Sensors.Null brings the list from 11 to 12 entries, matching the 4
        ' x 3 grid set below. Without it the grid has one slot more than the list has items.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
      End With
      viewingProfileData.ColumnCount = 4
      viewingProfileData.RowCount = 3
      Return New ViewingProfile(viewingProfileData)

    End Function

    ''' <summary>
    ''' Mirrors the ion chamber profile slot for slot, with DoseDiode as the second dose sensor, so
    ''' its 12 readings fill 4 x 3 without padding.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDDMammo() As ViewingProfile

      Dim viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      With viewingProfileData.Items
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        ' DoseRatioDDByAgms takes the slot that DoseRatioICByAgms holds in the ion chamber
        ' profile.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
      End With
      viewingProfileData.ColumnCount = 4
      viewingProfileData.RowCount = 3
      Return New ViewingProfile(viewingProfileData)

    End Function

    ''' <summary>
    ''' Smallest layout here: nine readings from Multi, Digitizer and the mA sensor on a 3 x 3 grid.
    ''' Unlike the other profiles it has no HVL, KVAverage or TotalPulseCount item.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsClampMammo() As ViewingProfile

      Dim viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      With viewingProfileData.Items
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        ' Current and CurrentRate both come from Sensors.mA, placed third in the first and second
        ' groups of three.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
      End With
      ' Three columns instead of the four used by most methods here; 3 x 3 = 9 equals the item
      ' count.
      viewingProfileData.ColumnCount = 3
      viewingProfileData.RowCount = 3
      Return New ViewingProfile(viewingProfileData)

    End Function

    ''' <summary>
    ''' Combines ion chamber and dose diode readings with per-pulse items. Fifteen readings plus one
    ''' Empty entry fill a 4 x 4 grid.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICDDMammo() As ViewingProfile

      Dim viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      With viewingProfileData.Items
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        ' In this profile and in the DAP plus dose diode one, TotalPulseCount comes third rather
        ' than near the end. Here it is followed by PulseAverageDuration, while the DAP version
        ' uses PulseRate.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        ' Multi, IonChamber and DoseDiode each contribute the same three items: Dose, DoseRate and
        ' DosePerPulse.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
        ' 15 readings plus this Empty entry give 16, which equals the 4 x 4 grid below.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
      End With
      viewingProfileData.ColumnCount = 4
      viewingProfileData.RowCount = 4
      Return New ViewingProfile(viewingProfileData)

    End Function

    ''' <summary>
    ''' Same structure as the ion chamber plus dose diode profile. DAPChamber's DoseAreaProduct,
    ''' DoseAreaProductRate and DoseAreaProductPerPulse take the place of the ion chamber items, and
    ''' PulseRate replaces PulseAverageDuration.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDAPDDMammo() As ViewingProfile

      Dim viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      With viewingProfileData.Items
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
        ' Pads the list to 16 as in the ion chamber plus dose diode profile. A 17th reading would
        ' need a larger grid.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
      End With
      ' 4 x 4 = 16 slots, the largest grid in this class.
      viewingProfileData.ColumnCount = 4
      viewingProfileData.RowCount = 4
      Return New ViewingProfile(viewingProfileData)

    End Function

    ''' <summary>
    ''' Builds the layout for the multi-sensor with an ion chamber and a current clamp: 12 readings
    ''' on a 3 x 4 grid. It has no Empty padding.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICClampMammo() As ViewingProfile

      ' The list is the clamp-only profile's nine readings plus IonChamber Dose, IonChamber
      ' DoseRate and Digitizer TotalPulseCount. These three extra items bring the count to twelve.
      Dim viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      With viewingProfileData.Items
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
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
      ' 3 x 4 = 12 matches the item count exactly. Adding a reading needs another row or column.
      viewingProfileData.ColumnCount = 3
      viewingProfileData.RowCount = 4
      Return New ViewingProfile(viewingProfileData)

    End Function

  End Class
End Namespace
