' Builds the automatic viewing profiles that MeasureViewProfileMapper returns for setups using the
' DLP chamber, with one ProfileMapper override per combination of sensors. Each override creates a
' ViewingProfileData under the shared automatic name and GUID. It then appends measurement item
' triples, each made of an item type, a sensor and the mapper's DeviceType, sets the grid's column
' and row counts, and wraps the result in a ViewingProfile. No state is kept between calls, and
' every call builds new objects. In every method the number of items added equals ColumnCount
' times RowCount, and Empty triples on Sensors.Null fill cells that have no measurement.
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Profiles
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
    Partial Public Class MeasureViewProfileMapper
        Inherits ProfileMapper
#Region "View Profile Definitions"

        ''' <summary>
        ''' Profile for the DLP chamber with a current clamp. DLP and DLP rate come from DLPChamber,
        ''' exposure duration from the Digitizer, and current and current rate from the mA sensor.
        ''' DLP per mAs also comes from the chamber. Six items exactly fill the 3 by 2 grid, and
        ''' there are no pulse items, unlike the Fluro variant below.
        ''' </summary>
        Protected Overrides Function ProfileForDLPAndClamp() As ViewingProfile
            ' Every profile in this file uses the same AutomaticProfileName and the GUID parsed
            ' from AutomaticProfileGuid, so every returned profile carries the same identity.
            ' Guid's string constructor throws if the constant is not a valid GUID string.
            Dim viewingProfile As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            ' Each triple ties an item type to the sensor that supplies it and to Me.DeviceType.
            ' The same item type read from a different sensor is a different triple.
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))

            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))

            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPermAs, Sensors.DLPChamber, Me.DeviceType))

            ' Three columns by two rows gives six cells, matching the six items added above.
            ' Adding or removing an item without changing these counts leaves the item count and
            ' the cell count unequal.
            viewingProfile.ColumnCount = 3
            viewingProfile.RowCount = 2

            ' A new ViewingProfile is built on each call. Nothing here caches or reuses an earlier
            ' result.
            Return New ViewingProfile(viewingProfile)
        End Function

        ''' <summary>
        ''' Starts with the same six items, in the same order, as ProfileForDLPAndClamp, then adds
        ''' three pulse items. The grid grows to 3 by 3 to hold nine items.
        ''' </summary>
        Protected Overrides Function ProfileForDLPAndClampFluro() As ViewingProfile
            Dim viewingProfile As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))

            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))

            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPermAs, Sensors.DLPChamber, Me.DeviceType))

            ' Pulse count and pulse rate come from the Digitizer, while DLP per pulse comes from
            ' the DLP chamber.
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, Me.DeviceType))

            viewingProfile.ColumnCount = 3
            viewingProfile.RowCount = 3

            Return New ViewingProfile(viewingProfile)
        End Function

        ''' <summary>
        ''' Fluoro profile for the DLP chamber alone, with no clamp, so it has no mA items. Five
        ''' measured items come first, then an Empty placeholder, then three more, for nine items in
        ''' a 3 by 3 grid.
        ''' </summary>
        Protected Overrides Function ProfileForDLPFluro() As ViewingProfile
            Dim viewingProfile As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, Me.DeviceType))

            ' The Empty item on Sensors.Null holds a cell with no measurement. It is the sixth of
            ' the nine items, so the three items after it take the last three cells.
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
            ' Temperature is read from the DLPChamber sensor, not from a separate sensor.
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, Me.DeviceType))

            viewingProfile.ColumnCount = 3
            viewingProfile.RowCount = 3

            Return New ViewingProfile(viewingProfile)
        End Function

        ''' <summary>
        ''' Combines the DLP chamber, a dose diode and a current clamp. The three chamber and
        ''' Digitizer items come first, then dose and dose rate from DoseDiode, pulse count, the two
        ''' mA items and pulse rate, nine in all for 3 by 3. Here Current comes before CurrentRate,
        ''' the reverse of the order in ProfileForDLPAndClamp.
        ''' </summary>
        Protected Overrides Function ProfileForDLPDDClamp() As ViewingProfile
            Dim viewingProfile As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))

            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))

            viewingProfile.ColumnCount = 3
            viewingProfile.RowCount = 3

            Return New ViewingProfile(viewingProfile)
        End Function

        ''' <summary>
        ''' Nine items for a 3 by 3 grid, added in three groups of three. DLP, DLP rate and DLP per
        ''' pulse come from the chamber. Dose, dose rate and dose per pulse come from DoseDiode.
        ''' Pulse count, pulse rate and duration come from the Digitizer.
        ''' </summary>
        Protected Overrides Function ProfileForDLPDDFluro() As ViewingProfile
            Dim viewingProfile As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, Me.DeviceType))

            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))

            viewingProfile.ColumnCount = 3
            viewingProfile.RowCount = 3

            Return New ViewingProfile(viewingProfile)
        End Function

        ''' <summary>
        ''' Mammography profile with the multi-sensor. kV peak, kV average, PPV, HVL, filtration,
        ''' dose and dose rate all come from Sensors.Multi. DLP and DLP rate come from the chamber,
        ''' and duration and pulse count come from the Digitizer. These 11 measured items plus one
        ''' placeholder fill the 4 by 3 grid.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPMammo() As ViewingProfile
            Dim viewingProfile As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
            ' The trailing Empty triple pads the 11 measured items to the 12 cells of a 4 by 3
            ' grid.
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, Me.DeviceType))

            viewingProfile.ColumnCount = 4
            viewingProfile.RowCount = 3

            Return New ViewingProfile(viewingProfile)
        End Function

        ''' <summary>
        ''' Largest profile: 15 measured items and one trailing placeholder fill a 4 by 4 grid of 16
        ''' cells. Dose, DoseRate and DosePerPulse each appear twice, once from Sensors.Multi and
        ''' once from DoseDiode. These are distinct triples because their sensors differ.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDDMammo() As ViewingProfile
            Dim viewingProfile As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
            ' This second dose group comes from the dose diode. The earlier group, from
            ' Sensors.Multi, stays separate.
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, Me.DeviceType))

            ' Four columns by four rows gives 16 cells, equal to the 16 items added above,
            ' including the placeholder.
            viewingProfile.ColumnCount = 4
            viewingProfile.RowCount = 4

            Return New ViewingProfile(viewingProfile)
        End Function

        ''' <summary>
        ''' Mammography with the multi-sensor and a current clamp. Its 12 items fill the 4 by 3 grid
        ''' with no placeholder. Current and current rate come from the mA sensor, and DLP and DLP
        ''' rate from the chamber.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPClampMammo() As ViewingProfile
            Dim viewingProfile As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
            ' Dose per mAs is taken from Sensors.Multi. The clamp profile without mammography
            ' instead shows DLP per mAs from the DLP chamber.
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, Me.DeviceType))

            viewingProfile.ColumnCount = 4
            viewingProfile.RowCount = 3

            Return New ViewingProfile(viewingProfile)
        End Function

        ''' <summary>
        ''' Pairs the DLP chamber with a DAP meter. DLP and DLP rate come from DLPChamber, duration
        ''' from the Digitizer, and DAP and DAP rate from the DAPCheckPlus sensor. Five measured
        ''' items plus an Empty placeholder fill the 3 by 2 grid.
        ''' </summary>
        Protected Overrides Function ProfileForDLPAndDAPCheck() As ViewingProfile
            Dim viewingProfile As ViewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, Me.DeviceType))
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, Me.DeviceType))
            ' Pads the five measured items to the six cells of the 3 by 2 grid.
            viewingProfile.Items.Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, Me.DeviceType))

            viewingProfile.ColumnCount = 3
            viewingProfile.RowCount = 2

            Return New ViewingProfile(viewingProfile)
        End Function

#End Region

    End Class
End Namespace
