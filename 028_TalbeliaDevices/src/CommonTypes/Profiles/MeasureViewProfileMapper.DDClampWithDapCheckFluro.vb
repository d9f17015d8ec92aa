' Builds the automatic measure-tab viewing profiles for six instrument combinations, each as an
' override of a ProfileMapper hook. Every method follows the same steps: create a
' ViewingProfileData under the shared automatic name and GUID, add measurement item identifiers,
' set a column and row count, then wrap the data in a new ViewingProfile. Each identifier is a
' triple of an item type, a sensor and the inherited DeviceType. Apart from reading those
' inherited values, the methods touch no shared state, so they can be called in any order and each
' call returns a fresh profile.
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
Partial Public Class MeasureViewProfileMapper
  Inherits ProfileMapper

  ''' <summary>
  ''' Fluro combination of Agms and DD clamp with DapCheck: exactly 16 readings are listed, matching
  ''' 4 columns times 4 rows, so no Empty padding is needed.
  ''' </summary>
  Protected Overrides Function ProfileForAgmsDDClampAndDapCheckFluro() As ViewingProfile
    'measure tab
    Dim profileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
    ' The sequence of Add calls fixes the order of the items, so moving a line moves that reading
    ' within the profile. The first four entries here (DAP and DAP rate from DAPCheckPlus, then
    ' duration and total pulse count from the Digitizer) also open every other Fluro profile in
    ' this file.
    With profileData.Items
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
      ' Dose and DoseRate are added again below for DoseDiode; only the sensor part of the triple
      ' tells the two entries apart.
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
      ' The ratio item is attached to the DoseDiode sensor, not to Multi.
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
      ' DosePermAs is read from Multi here, whereas the IC and Dap profiles read it from DoseDiode
      ' or IonChamber.
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
    End With
    ' Every profile in this file keeps its item count equal to ColumnCount times RowCount (here 16
    ' = 4 x 4); adding or removing a reading means adjusting these counts or the Empty padding to
    ' match.
    profileData.ColumnCount = 4
    profileData.RowCount = 4
    Return New ViewingProfile(profileData)
  End Function

  ''' <summary>
  ''' IC variant: the Multi readings of the Agms profile give way to IonChamber dose, dose rate,
  ''' dose per pulse and DosePermAs, and DoseDiode gains dose per pulse and DosePermAs.
  ''' </summary>
  Protected Overrides Function ProfileForICDDClampAndDapCheckFluro() As ViewingProfile
    'measure tab
    Dim profileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
    With profileData.Items
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
      ' Fifteen real readings leave one cell of the 4 x 4 grid open, so an Empty item with the
      ' Null sensor pads the list to 16.
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
    End With
    profileData.ColumnCount = 4
    profileData.RowCount = 4
    Return New ViewingProfile(profileData)
  End Function

  ''' <summary>
  ''' Dap variant: a DAPChamber supplies a second DAP and DAP-rate pair next to the DAPCheckPlus
  ''' pair, plus DoseAreaProductPermAs further down.
  ''' </summary>
  Protected Overrides Function ProfileForDapDDClampAndDapCheckFluro() As ViewingProfile
    'Measure Tab
    Dim profileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
    With profileData.Items
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAs, Sensors.DAPChamber, DeviceType))
      ' Only fourteen real readings are listed here, so two Empty and Null entries bring the list
      ' up to the 16 cells of the grid.
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
    End With
    profileData.ColumnCount = 4
    profileData.RowCount = 4
    Return New ViewingProfile(profileData)
  End Function

  ''' <summary>
  ''' Combines the IonChamber dose, dose rate and dose per pulse with the Multi kV, dose, dose rate
  ''' and HVL set; these sixteen readings fill the grid, so DoseDiode keeps only its dose and dose
  ''' rate.
  ''' </summary>
  Protected Overrides Function ProfileForAgmsICDDClampAndDapCheckFluro() As ViewingProfile
    'measure tab
    Dim profileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
    With profileData.Items
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
    End With
    profileData.ColumnCount = 4
    profileData.RowCount = 4
    Return New ViewingProfile(profileData)
  End Function

  ''' <summary>
  ''' Same layout as the Agms IC profile except that the DAPChamber DAP pair takes the place of the
  ''' three IonChamber readings.
  ''' </summary>
  Protected Overrides Function ProfileForAgmsDapDDClampAndDapCheckFluro() As ViewingProfile
    'measure tab
    Dim profileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
    With profileData.Items
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
      ' That swap leaves fifteen real readings, so one Empty and Null entry pads the list to the
      ' 16 cells of the 4 x 4 grid.
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
    End With
    profileData.ColumnCount = 4
    profileData.RowCount = 4
    Return New ViewingProfile(profileData)
  End Function

  ''' <summary>
  ''' Mammo profile with no DAP, digitizer or pulse items: it pairs Multi, IonChamber and DoseDiode
  ''' dose readings with Multi HVL and Filtration, the mA current pair and IonChamber DosePermAs.
  ''' </summary>
  Protected Overrides Function ProfileForAgmsICDDAndClampMammo() As ViewingProfile
    'measure tab
    Dim profileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
    With profileData.Items
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
      .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
    End With
    ' Twelve items fill 3 columns by 4 rows exactly; this is the only grid in the file narrower
    ' than four columns.
    profileData.ColumnCount = 3
    profileData.RowCount = 4
    Return New ViewingProfile(profileData)
  End Function
End Class
End Namespace
