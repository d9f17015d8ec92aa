' Builds the default viewing layouts for a range of sensor combinations: DAP chamber, ion chamber,
' dose diode, mA clamp, light and a multi-sensor mammography setup. Each override follows the same
' steps. It creates a ViewingProfileData, adds MeasurementItemIdentifierTriple entries (item type,
' supplying sensor, device type) in display order, sets the grid size and wraps the result in a
' new ViewingProfile. The methods share no mutable state. They only read AutomaticProfileName,
' AutomaticProfileGuid and DeviceType, so they can be called in any order and each call returns a
' fresh profile.
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Profiles
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.CommonTypes

Namespace CommonTypes.Profiles

  Partial Public Class MeasureViewProfileMapper
    Inherits ProfileMapper


#Region "Definitions of the Viewing Profiles"
    ''' <summary>
    ''' Layout for a DAP chamber combined with the mA clamp. Dose-area values come from the DAP
    ''' chamber, current values from the mA sensor, and timing and pulse values from the digitizer.
    ''' Because each triple names its sensor, the same item type may appear more than once when
    ''' different sensors supply it.
    ''' </summary>
    Protected Overrides Function ProfileForDAPAndClampFluro() As ViewingProfile
      ' Every profile in this class is created under the same name and GUID. Identity therefore
      ' never distinguishes these layouts; only the item list and the grid size differ.
      Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      With data.Items
        ' Items are added in the order they should be listed. Reordering these lines changes the
        ' order in the profile's item collection.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAs, Sensors.DAPChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, Me.DeviceType))
      End With
      ' The grid size matches the item count: 3 columns × 3 rows = 9 cells for the nine triples
      ' above. This equality holds in every method here, so adding or removing an item also means
      ' adjusting one of these counts.
      data.ColumnCount = 3
      data.RowCount = 3
      Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' The smallest layout: two light-sensor rates in a single row of two columns (2 × 1 = 2
    ''' cells).
    ''' </summary>
    Protected Overrides Function ProfileForLight() As ViewingProfile
      Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      With data.Items
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.LuminanceRate, Sensors.Light, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.IlluminanceRate, Sensors.Light, Me.DeviceType))
      End With
      ' Two items fill exactly one row of two columns.
      data.ColumnCount = 2
      data.RowCount = 1
      Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Ion-chamber layout with nine items. Dose, rate, per-pulse dose and temperature come from the
    ''' ion chamber. Duration, pulse count, pulse rate, air pressure and trigger level come from the
    ''' digitizer.
    ''' </summary>
    Protected Overrides Function ProfileForICFluro() As ViewingProfile
      Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      With data.Items
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.IonChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.AirPressure, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, Me.DeviceType))
      End With
      ' Nine items, so a 3 × 3 grid.
      data.ColumnCount = 3
      data.RowCount = 3
      Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' DAP-chamber layout. Unlike the other DAP layouts, it also asks the DAP chamber for
    ''' DosePerPulse and Temperature, next to its per-pulse dose-area product.
    ''' </summary>
    Protected Overrides Function ProfileForDAPFluro() As ViewingProfile
      Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      With data.Items
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DAPChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.DAPChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, Me.DeviceType))
      End With
      data.ColumnCount = 3
      data.RowCount = 3
      Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' DAP chamber plus dose diode plus mA clamp. The blank lines group the items by source: DAP
    ''' values with duration, then dose-diode values, then pulse count, current and pulse rate. That
    ''' makes nine items in a 3 × 3 grid.
    ''' </summary>
    Protected Overrides Function ProfileForDAPDDClamp() As ViewingProfile
      Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      With data.Items
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))

        ' These Dose and DoseRate entries are tied to the dose diode, so they stay distinct from
        ' any ion-chamber or multi-sensor dose items.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))

      End With
      data.ColumnCount = 3
      data.RowCount = 3
      Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' The only layout with twelve items, hence RowCount 4 (3 × 4 = 12). Dose, DoseRate and
    ''' DosePerPulse each appear twice, once from the ion chamber and once from the dose diode. Only
    ''' the sensor in the triple tells each pair apart.
    ''' </summary>
    Protected Overrides Function ProfileForICDDFluro() As ViewingProfile
      Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      With data.Items
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
        ' The ratio of diode dose to ion-chamber dose is requested from the DoseDiode sensor.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByIC, Sensors.DoseDiode, Me.DeviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerSensor, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, Me.DeviceType))
        ' The diode per-pulse value comes last in the list, well after the ion-chamber per-pulse
        ' entry, so the two are not adjacent in item order.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, Me.DeviceType))
      End With
      ' 3 columns × 4 rows = 12 cells, one for each item above.
      data.ColumnCount = 3
      data.RowCount = 4
      Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' DAP chamber plus dose diode, arranged as three groups of three. The first group holds the
    ''' DAP dose-area product, rate and per-pulse value, the second the diode dose, rate and
    ''' per-pulse value, and the third the digitizer pulse count, pulse rate and duration.
    ''' </summary>
    Protected Overrides Function ProfileForDAPDDFluro() As ViewingProfile
      Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      With data.Items
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, Me.DeviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, Me.DeviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))

      End With
      data.ColumnCount = 3
      data.RowCount = 3
      Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Dose-diode-only layout: six items in a 2-column, 3-row grid. Its item list and grid match
    ''' ProfileForDDFluro item for item, so a change meant for both must be made in both.
    ''' </summary>
    Protected Overrides Function ProfileForDD() As ViewingProfile
      Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      With data.Items
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
      End With
      ' Six items need 2 × 3 cells; a 3 × 3 grid would leave three cells without an item.
      data.ColumnCount = 2
      data.RowCount = 3
      Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Same six items, same order and same 2 × 3 grid as ProfileForDD.
    ''' </summary>
    Protected Overrides Function ProfileForDDFluro() As ViewingProfile
      Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      With data.Items
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
      End With
      data.ColumnCount = 2
      data.RowCount = 3
      Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Mammography layout. Most items come from Sensors.Multi: tube voltage, filtration, dose, dose
    ''' rate, HVL, tube anode and tube filter. Only duration and total pulse count come from the
    ''' digitizer.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsMammo() As ViewingProfile
      Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
      With data.Items
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, Me.DeviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, Me.DeviceType))
        ' The ninth item completes the 3 × 3 grid set below.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
      End With
      data.ColumnCount = 3
      data.RowCount = 3
      Return New ViewingProfile(data)
    End Function
#End Region

  End Class
End Namespace
