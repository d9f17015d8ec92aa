Option Explicit On
Option Strict On

Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.DeviceServices

Namespace CommonTypes.Profiles

    Partial Public NotInheritable Class ProfileDefinitionGenerator

        ''' <summary>
        ''' Builds a fresh "All" profile on every call and caches nothing, so callers can change the
        ''' returned profile without affecting later calls. The method is Shared, so _deviceType
        ''' must be a Shared field or a constant, and it is read at the time of the call. Every
        ''' entry below except the first is a triple of item type, sensor and that device type. Two
        ''' entries count as different columns when only their sensor differs.
        ''' </summary>
        Public Shared Function CreateListAvailableColumnsProfile() As ViewingProfile
            ' The identifier is a fixed literal, so every call gives the profile the same Guid.
            ' Building it with Guid.NewGuid instead would give each call a different identifier
            ' for the same "All" profile.
            Dim listAvailableColumns = New ViewingProfileData("All", New Guid("6D9C13D5-53A6-49C3-9A21-F053D55B7FCA"))
            ' VB evaluates listAvailableColumns.Items once when this With block opens, and every
            ' leading-dot .Add below goes to that same collection. Entries are appended in call
            ' order, so the sequence of Add calls here is the order callers see when they walk
            ' Items. The sensor in each triple is what keeps entries with the same item type
            ' apart.
            With listAvailableColumns.Items
                ' This is the only entry not built from ItemTypes, Sensors and _deviceType. It
                ' uses the framework's standard hierarchical index with an empty sensor and an
                ' empty device type, so it stays the same whatever device this generator is built
                ' for. It is added ahead of every device column.
                .Add(New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementHierarchicalIndex, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty))
                ' Most measurement types are followed by Roi1, Roi2 and Roi3 variants for the same
                ' sensor. New measurement types that support regions should keep that four-entry
                ' pattern. StartTime has no EndTime counterpart, only the three EndTimeRoi
                ' entries.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.StartTime, Sensors.Digitizer, _deviceType))
                ' These three StartTime region entries follow the base StartTime just above,
                ' completing its four-entry group. Every timing entry from StartTime to
                ' DurationRoi3 uses Sensors.Digitizer, so the list holds one set of timing columns
                ' rather than one per measuring sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.StartTimeRoi1, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.StartTimeRoi2, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.StartTimeRoi3, Sensors.Digitizer, _deviceType))
                ' EndTimeRoi1 follows StartTimeRoi3 directly because there is no base EndTime. The
                ' Digitizer timing group therefore holds 4 StartTime, 3 EndTime and 4 Duration
                ' entries. That is 11 in total, not the 12 that three full four-entry groups would
                ' give.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.EndTimeRoi1, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.EndTimeRoi2, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.EndTimeRoi3, Sensors.Digitizer, _deviceType))
                ' Duration closes the timing group with its base entry and Roi1 to Roi3. With the
                ' hierarchical index in front, it brings the running count to 12 entries before
                ' the first Sensors.Multi entry.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi1, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi2, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi3, Sensors.Digitizer, _deviceType))
                ' The Sensors.Multi block starts here. It covers kV, dose, dose rate, half-value
                ' layer, calibration title, filtration, several kV forms and the pulse-based
                ' values. It runs until the first separator line.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, _deviceType))
                ' KiloVoltPeak Roi variants for Multi. The Dynalyzer block near the end adds the
                ' same four KiloVoltPeak item types under its own sensor, so this item type
                ' contributes 8 entries in all, 4 per sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeakRoi1, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeakRoi2, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeakRoi3, Sensors.Multi, _deviceType))
                ' Dose is added under three sensors in this method: Multi here, then IonChamber
                ' and DoseDiode. Each sensor brings a base entry and three Roi variants, giving 12
                ' Dose-family entries that differ only in their sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRoi1, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRoi2, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRoi3, Sensors.Multi, _deviceType))
                ' DoseRate follows the same three-sensor spread as Dose: Multi, IonChamber and
                ' DoseDiode, four entries each. That makes 12 DoseRate-family entries.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRateRoi1, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRateRoi2, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRateRoi3, Sensors.Multi, _deviceType))
                ' HVL and its Roi variants appear only under Sensors.Multi in this list. A
                ' half-value layer column for any other sensor would have to be added as a new
                ' four-entry group in that sensor's block.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVLRoi1, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVLRoi2, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVLRoi3, Sensors.Multi, _deviceType))
                ' The Digitizer's total pulse count and its three Roi variants. The same item
                ' types come again under Sensors.Multi further down, and both sets stay because
                ' the sensor is part of each triple.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, _deviceType))
                ' With the matching Multi set further down, TotalPulseCount contributes 8 entries:
                ' Digitizer and Multi, four each.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCountRoi1, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCountRoi2, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCountRoi3, Sensors.Digitizer, _deviceType))
                ' UserComment and Modality are tied to Sensors.Null and not to a measuring sensor,
                ' yet they still carry _deviceType like every other device column.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, _deviceType))
                ' ConnectionType and ErrorMessage are single Digitizer entries with no Roi
                ' variants. They sit between UserComment and the pulse values.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.ConnectionType, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.ErrorMessage, Sensors.Digitizer, _deviceType))
                ' PulseCount has no Roi variants and appears only under the Digitizer.
                ' TotalPulseCount has Roi variants under both Digitizer and Multi. The two are
                ' different item types and so separate columns.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseCount, Sensors.Digitizer, _deviceType))
                ' Digitizer PulseRate, with Roi1 to Roi3 on the next three Add calls. The Multi
                ' block repeats the same four item types, so there are 8 PulseRate-family entries
                ' in total.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRateRoi1, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRateRoi2, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRateRoi3, Sensors.Digitizer, _deviceType))
                ' Digitizer PulseAverageDuration with its Roi variants. The Multi set added after
                ' the Multi TotalPulseCount group mirrors it, again giving 8 entries across the
                ' two sensors.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDurationRoi1, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDurationRoi2, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDurationRoi3, Sensors.Digitizer, _deviceType))
                ' PrePulseDuration, TriggerLevel, TriggerSensor and FullWidthHalfMax are four
                ' single Digitizer entries with no Roi variants. They do not follow the four-entry
                ' pattern. This stretch of 16 entries, from UserComment to FullWidthHalfMax,
                ' brings the running count to 48.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PrePulseDuration, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerSensor, Sensors.Digitizer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, _deviceType))
                ' Calibration title and filtration are kept per Roi, like the measured values, so
                ' each region can show its own setting.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CalibrationTitle, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CalibrationTitleRoi1, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CalibrationTitleRoi2, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CalibrationTitleRoi3, Sensors.Multi, _deviceType))
                ' Modality sits between the CalibrationTitle and Filtration groups, both under
                ' Multi. Because Items keeps Add order, moving this call changes only where
                ' Modality lands in the list, not which columns exist.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Modality, Sensors.Null, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FiltrationRoi1, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FiltrationRoi2, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.FiltrationRoi3, Sensors.Multi, _deviceType))
                ' KVPPV under Multi with its Roi variants. The Dynalyzer block repeats the same
                ' four KVPPV item types under its own sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPVRoi1, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPVRoi2, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPVRoi3, Sensors.Multi, _deviceType))
                ' KVAverage under Multi with its Roi variants. Like KVPPV and KiloVoltPeak, it is
                ' repeated as a four-entry group in the Dynalyzer block.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverageRoi1, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverageRoi2, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverageRoi3, Sensors.Multi, _deviceType))
                ' KVFftAveragekV appears only under Sensors.Multi. The Dynalyzer block does not
                ' repeat it, unlike KiloVoltPeak, KVAverage and KVPPV. The four Multi kV forms
                ' give 16 entries: KiloVoltPeak, KVPPV, KVAverage and KVFftAveragekV, four each.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekV, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekVRoi1, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekVRoi2, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekVRoi3, Sensors.Multi, _deviceType))
                ' These repeat the Digitizer's TotalPulseCount and PulseAverageDuration entries
                ' under Sensors.Multi. They are separate columns, not duplicates, because the
                ' sensor differs.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCountRoi1, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCountRoi2, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCountRoi3, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDurationRoi1, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDurationRoi2, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDurationRoi3, Sensors.Multi, _deviceType))
                ' DosePerPulse is listed under Multi, IonChamber and DoseDiode, with Roi1 to Roi3
                ' each, for 12 entries. The DAP and DLP chambers use their own per-pulse item
                ' types, DoseAreaProductPerPulse and DoseLengthProductPerPulse, instead of this
                ' one.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulseRoi1, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulseRoi2, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulseRoi3, Sensors.Multi, _deviceType))
                ' DosePermAs follows the same pattern under Multi, IonChamber and DoseDiode, four
                ' entries each. DAPChamber, DLPChamber and DAPCheckPlus have separate per-mAs item
                ' types and do not share this one.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAsRoi1, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAsRoi2, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAsRoi3, Sensors.Multi, _deviceType))
                ' OverallDoseRate has no Roi variants under any sensor that lists it: Multi,
                ' IonChamber and DoseDiode.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.OverallDoseRate, Sensors.Multi, _deviceType))
                ' PulseRate with its Roi variants also appears under the Digitizer above. This set
                ' belongs to Sensors.Multi.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRateRoi1, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRateRoi2, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRateRoi3, Sensors.Multi, _deviceType))
                ' PeakAverageRate with Roi1 to Roi3 is added under five sensors: Multi,
                ' IonChamber, DAPChamber, DLPChamber and DoseDiode. That is 20 entries of one
                ' item-type family, told apart only by sensor. This Multi group brings the running
                ' count to 94.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRate, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi1, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi2, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi3, Sensors.Multi, _deviceType))
                '------------------------------------------------------------------------------------------------------------------------------
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, _deviceType))
                ' IonChamber block. It repeats the dose, rate, per-pulse and per-mAs set of Multi,
                ' and adds its ratio against Agms and its own temperature.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRoi1, Sensors.IonChamber, _deviceType))
                ' DoseRoi2 and DoseRoi3 complete the IonChamber Dose group that begins above the
                ' block comment. The group still has a base entry and three Roi variants, like the
                ' Multi and DoseDiode Dose groups.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRoi2, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRoi3, Sensors.IonChamber, _deviceType))
                ' This DoseLengthProduct entry for the IonChamber has no Roi variants, unlike the
                ' full DoseLengthProduct set under DLPChamber below.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.IonChamber, _deviceType))
                ' IonChamber DoseRate with its three Roi variants. It matches the Multi and
                ' DoseDiode DoseRate groups, so each of the three dose sensors exposes the same
                ' four rate columns.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRateRoi1, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRateRoi2, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRateRoi3, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulseRoi1, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulseRoi2, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulseRoi3, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAsRoi1, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAsRoi2, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAsRoi3, Sensors.IonChamber, _deviceType))
                ' DoseRatioICByAgms with Roi1 to Roi3. Its reverse, DoseRatioAgmsByIC, is added
                ' near the end under Multi with no Roi variants. The two directions therefore do
                ' not have matching region columns.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioICByAgms, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioICByAgmsRoi1, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioICByAgmsRoi2, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioICByAgmsRoi3, Sensors.IonChamber, _deviceType))
                ' Temperature is listed separately for each chamber-type sensor: IonChamber,
                ' DAPChamber, DLPChamber and DAPCheckPlus. Each sensor's own reading is a separate
                ' column.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.IonChamber, _deviceType))
                '------------------------------------------------------------------------------------------------------------------------------
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.AirPressure, Sensors.Digitizer, _deviceType))
                '------------------------------------------------------------------------------------------------------------------------------
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.OverallDoseRate, Sensors.IonChamber, _deviceType))
                ' The IonChamber's peak average rate set is kept apart from its main block by a
                ' separator, and so is AirPressure. The order of the Add calls is the order in
                ' which the entries end up in Items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRate, Sensors.IonChamber, _deviceType))
                ' In the IonChamber, DAPChamber, DLPChamber and DoseDiode blocks, the Overall rate
                ' entry comes directly before the PeakAverageRate group and has no Roi variants.
                ' Together they add five entries per sensor. After this group the running count is
                ' 122.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi1, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi2, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi3, Sensors.IonChamber, _deviceType))
                '------------------------------------------------------------------------------------------------------------------------------
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, _deviceType))
                ' The DAPChamber block has four four-entry groups: DoseAreaProduct, its rate, per
                ' pulse and per mAs. Those 16 entries, then Temperature, make 17.
                ' OverallDoseAreaProductRate and the PeakAverageRate group follow, for 22
                ' DAPChamber entries here.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRoi1, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRoi2, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRoi3, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRateRoi1, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRateRoi2, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRateRoi3, Sensors.DAPChamber, _deviceType))
                ' DoseAreaProductPerPulse also appears with Roi variants in the DAPCheckPlus
                ' block. Per-pulse dose-area product therefore exists as two separate four-entry
                ' groups, one per sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulseRoi1, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulseRoi2, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulseRoi3, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAs, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAsRoi1, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAsRoi2, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAsRoi3, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.DAPChamber, _deviceType))
                '------------------------------------------------------------------------------------------------------------------------------
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.OverallDoseAreaProductRate, Sensors.DAPChamber, _deviceType))
                ' This DAPChamber group uses the generic PeakAverageRate item type shared by the
                ' dose sensors, not a DAP-specific one, so only Sensors.DAPChamber sets it apart.
                ' The DAPChamber area ends here with the running count at 144.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRate, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi1, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi2, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi3, Sensors.DAPChamber, _deviceType))
                '------------------------------------------------------------------------------------------------------------------------------
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, _deviceType))
                ' The DLPChamber block mirrors DAPChamber with DoseLengthProduct item types:
                ' product, rate, per pulse and per mAs, four entries each, then Temperature, for
                ' 17 entries. Its Overall and PeakAverageRate group brings the running count to
                ' 166.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRoi1, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRoi2, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRoi3, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRateRoi1, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRateRoi2, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRateRoi3, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulseRoi1, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulseRoi2, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulseRoi3, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPermAs, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPermAsRoi1, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPermAsRoi2, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPermAsRoi3, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.DLPChamber, _deviceType))
                '------------------------------------------------------------------------------------------------------------------------------
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.OverallDoseLengthProductRate, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRate, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi1, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi2, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi3, Sensors.DLPChamber, _deviceType))
                '------------------------------------------------------------------------------------------------------------------------------
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, _deviceType))
                ' The DoseDiode block has six four-entry groups: Dose, DoseRate, DosePerPulse,
                ' DosePermAs and the two ratios DDByAgms and DDByIC, for 24 entries. Unlike the
                ' chamber sensors, DoseDiode has no Temperature entry.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRoi1, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRoi2, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRoi3, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRateRoi1, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRateRoi2, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRateRoi3, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulseRoi1, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulseRoi2, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulseRoi3, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAsRoi1, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAsRoi2, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAsRoi3, Sensors.DoseDiode, _deviceType))
                ' DoseRatioDDByAgms carries Roi1 to Roi3. Its reverse, DoseRatioAgmsByDD, is added
                ' in the trailing group under Multi as a single entry.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgmsRoi1, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgmsRoi2, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgmsRoi3, Sensors.DoseDiode, _deviceType))
                ' DoseRatioDDByIC carries Roi1 to Roi3. Its reverse, DoseRatioICByDD, is added in
                ' the trailing group under IonChamber as a single entry.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByIC, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByICRoi1, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByICRoi2, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByICRoi3, Sensors.DoseDiode, _deviceType))
                '------------------------------------------------------------------------------------------------------------------------------
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.OverallDoseRate, Sensors.DoseDiode, _deviceType))
                '------------------------------------------------------------------------------------------------------------------------------
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRate, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi1, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi2, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi3, Sensors.DoseDiode, _deviceType))
                '------------------------------------------------------------------------------------------------------------------------------
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, _deviceType))
                ' The mA block uses current-specific item types rather than the dose ones.
                ' Current, CurrentPerPulse and CurrentRate have four entries each, and
                ' OverallCurrentRate ends the block, for 13 entries. It has no Temperature and no
                ' PeakAverageRate group.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRoi1, Sensors.mA, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRoi2, Sensors.mA, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRoi3, Sensors.mA, _deviceType))
                ' CurrentPerPulse is the mA counterpart of DosePerPulse and follows the same
                ' base-plus-three-Roi pattern.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulse, Sensors.mA, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulseRoi1, Sensors.mA, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulseRoi2, Sensors.mA, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentPerPulseRoi3, Sensors.mA, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRateRoi1, Sensors.mA, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRateRoi2, Sensors.mA, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRateRoi3, Sensors.mA, _deviceType))
                ' OverallCurrentRate has no Roi variants, matching every other Overall rate entry
                ' in this list. Here it closes the mA block instead of preceding a PeakAverageRate
                ' group. Running count after it: 208.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.OverallCurrentRate, Sensors.mA, _deviceType))
                '------------------------------------------------------------------------------------------------------------------------------
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.LuminanceRate, Sensors.Light, _deviceType))
                ' The Light block has two four-entry groups, LuminanceRate and IlluminanceRate,
                ' for 8 entries. It has no Overall rate, no PeakAverageRate and no Temperature.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.LuminanceRateRoi1, Sensors.Light, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.LuminanceRateRoi2, Sensors.Light, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.LuminanceRateRoi3, Sensors.Light, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.IlluminanceRate, Sensors.Light, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.IlluminanceRateRoi1, Sensors.Light, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.IlluminanceRateRoi2, Sensors.Light, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.IlluminanceRateRoi3, Sensors.Light, _deviceType))
                '------------------------------------------------------------------------------------------------------------------------------
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, _deviceType))
                ' The DAPCheckPlus block has DoseAreaProduct, its rate and per-pulse groups, four
                ' entries each, then OverallDoseAreaProductRate and Temperature, for 14 entries.
                ' Its per-mAs column and one DAP ratio are added separately near the end.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRoi1, Sensors.DAPCheckPlus, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRoi2, Sensors.DAPCheckPlus, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRoi3, Sensors.DAPCheckPlus, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRateRoi1, Sensors.DAPCheckPlus, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRateRoi2, Sensors.DAPCheckPlus, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRateRoi3, Sensors.DAPCheckPlus, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulseRoi1, Sensors.DAPCheckPlus, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulseRoi2, Sensors.DAPCheckPlus, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulseRoi3, Sensors.DAPCheckPlus, _deviceType))
                ' Unlike DAPChamber, where OverallDoseAreaProductRate opens a PeakAverageRate
                ' group, DAPCheckPlus has no PeakAverageRate entries. Its Overall rate therefore
                ' sits inside the main block, just before Temperature.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.OverallDoseAreaProductRate, Sensors.DAPCheckPlus, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.DAPCheckPlus, _deviceType))
                '------------------------------------------------------------------------------------------------------------------------------
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, _deviceType))
                ' The Dynalyzer block repeats three Multi kV item types: KiloVoltPeak, KVAverage
                ' and KVPPV, four entries each. KVSecond follows, for 13 entries, bringing the
                ' running count to 243.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeakRoi1, Sensors.Dynalyzer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeakRoi2, Sensors.Dynalyzer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeakRoi3, Sensors.Dynalyzer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverageRoi1, Sensors.Dynalyzer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverageRoi2, Sensors.Dynalyzer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverageRoi3, Sensors.Dynalyzer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPVRoi1, Sensors.Dynalyzer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPVRoi2, Sensors.Dynalyzer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPVRoi3, Sensors.Dynalyzer, _deviceType))
                ' KVSecond appears only under the Dynalyzer and has no Roi variants.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVSecond, Sensors.Dynalyzer, _deviceType))
                '------------------------------------------------------------------------------------------------------------------------------
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.SensorID, Sensors.Digitizer, _deviceType))
                ' Serial is added once for each of nine sensors, from Multi here through mA. The
                ' Digitizer gets SensorID just above instead of a Serial entry, and Sensors.Null
                ' gets neither. Each Serial entry is a separate column because the sensor differs.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.IonChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.DAPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.DLPChamber, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.DoseDiode, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.Light, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.DAPCheckPlus, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.Dynalyzer, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.mA, _deviceType))
                '------------------------------------------------------------------------------------------------------------------------------
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseDutyCylce, Sensors.Digitizer, _deviceType))
                ' PulseDutyCylce and PulseRepetitionPeriod are single Digitizer entries placed
                ' after the Serial group, away from the main Digitizer block. Their position only
                ' affects where they sit in Items.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRepetitionPeriod, Sensors.Digitizer, _deviceType))
                ' DosePerTotalDose appears three times in this trailing group, under Multi,
                ' IonChamber and DoseDiode, with no Roi variants. Its three entries are
                ' interleaved with the ratio entries rather than grouped together.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerTotalDose, Sensors.Multi, _deviceType))
                ' Each dose ratio is added once in each direction, filed under the sensor its name
                ' puts first. AgmsByDD and AgmsByIC are under Multi, ICByDD is under IonChamber,
                ' and DDByAgms, DDByIC and ICByAgms sit in the IonChamber and DoseDiode blocks
                ' above. The ratios in this trailing group have no Roi variants, while DDByAgms,
                ' DDByIC and ICByAgms above each carry Roi1 to Roi3.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioAgmsByDD, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioAgmsByIC, Sensors.Multi, _deviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerTotalDose, Sensors.IonChamber, _deviceType))
                ' Counting both directions, the six dose ratio item types give 15 entries.
                ' DDByAgms, DDByIC and ICByAgms have four each, for 12. AgmsByDD, AgmsByIC and
                ' ICByDD have one each, for 3.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioICByDD, Sensors.IonChamber, _deviceType))
                ' The dose-area-product ratio follows the same pairing. DapChamberByDapCheck is
                ' under DAPChamber, and the reverse, DapCheckByDapChamber, comes three lines below
                ' under DAPCheckPlus.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRatioDapChamberByDapCheck, Sensors.DAPChamber, _deviceType))
                ' This third DosePerTotalDose entry, under DoseDiode, sits between the two DAP
                ' ratio entries. The trailing group follows the order of the Add calls, not any
                ' grouping by sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerTotalDose, Sensors.DoseDiode, _deviceType))
                ' DAPCheckPlus gets its per-mAs column only here and without Roi variants.
                ' DAPChamber's per-mAs columns, with Roi1 to Roi3, are in its own block.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAs, Sensors.DAPCheckPlus, _deviceType))
                ' DapCheckByDapChamber is the last entry and, like DapChamberByDapCheck, has no
                ' Roi variants. Outside its own block, DAPCheckPlus gets three entries: its
                ' Serial, the per-mAs column and this ratio. The final count is 264 entries: the
                ' hierarchical index plus 263 triples carrying _deviceType.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRatioDapCheckByDapChamber, Sensors.DAPCheckPlus, _deviceType))
            End With
            ' The grid is 4 columns by 5 rows, which gives 20 cells. It is set separately and not
            ' worked out from Items, which holds far more than 20 entries. Changing the item list
            ' therefore never changes the grid shape.
            listAvailableColumns.ColumnCount = 4
            ' Items ends with 264 entries against 4 x 5 = 20 cells, and nothing here pads or trims
            ' the list to the grid. ColumnCount and RowCount stay as written even when entries are
            ' added or removed.
            listAvailableColumns.RowCount = 5

            ' The filled data is wrapped in a new ViewingProfile. The data object is built inside
            ' this method and is not stored anywhere else here.
            Return (New ViewingProfile(listAvailableColumns))

        End Function

    End Class

End Namespace
