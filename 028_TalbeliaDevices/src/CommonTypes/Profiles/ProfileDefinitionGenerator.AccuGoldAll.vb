' Builds one fixed viewing profile that lists every measurement item this device class reports,
' grouped by sensor. A ViewingProfileData is created with a name and a literal Guid, then its
' Items collection is filled through a single With block with identifier triples of item type,
' sensor and device type, and the filled data is wrapped in a ViewingProfile and returned. Apart
' from the leading index row, every row pairs an ItemTypes value and a Sensors value with the
' shared _deviceType field. No state is kept between calls, and no call order is needed beyond
' having _deviceType set before this runs.
Imports Talbelia.Devices.AccuGold.Definitions

Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles
  Partial Public NotInheritable Class ProfileDefinitionGenerator
#Region "Create ViewingProfile implementations"

#Region "All data"

#Region "All data"
    ''' <summary>
    ''' Shared, so callers need no generator instance. Each call builds a new data object and a new
    ''' ViewingProfile, with no caching, so changes made by one caller to the returned profile do
    ''' not show up in the result of a later call. The method takes no input and has no branches, so
    ''' its output depends only on the literals below and on the current value of _deviceType.
    ''' </summary>
    Public Shared Function CreateAccuGoldAllProfile() As ViewingProfile
      ' The name string and the Guid are both literals, so every call returns a profile with the
      ' same name and identifier. Anything that tells profiles apart by this Guid will see
      ' repeated results as the same profile, and editing the literal turns it into a different
      ' one.
      Dim profile = New ViewingProfileData("AG3 All", New Guid("BB10A2D2-3FFF-4228-817E-34C57B907D49"))

      ' Inside the With block each leading .Add is a call on profile.Items. The rows are added in
      ' the order they are written here, so any consumer that follows the collection's order sees
      ' the sensor groups in this sequence.
      With profile.Items
        ' Only this row uses the framework's standard types: StandardItemTypes, an empty sensor
        ' and an empty device type instead of _deviceType. It is added before any device item, so
        ' it comes ahead of all sensor data in the Add order.
        .Add(New MeasurementItemIdentifierTriple(StandardItemTypes.MeasurementHierarchicalIndex, StandardSensorTypes.EmptySensor, StandardDeviceTypes.Empty))

        ' The Digitizer rows start here. Most quantities in this profile take four consecutive
        ' rows: the base item type followed by its Roi1, Roi2 and Roi3 variants, all with the same
        ' sensor. This start-time group is the first of those blocks.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.StartTime, Sensors.Digitizer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.StartTimeRoi1, Sensors.Digitizer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.StartTimeRoi2, Sensors.Digitizer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.StartTimeRoi3, Sensors.Digitizer, _deviceType))
        ' Duration is a base item plus three Roi variants here, and the same four-row Duration
        ' block appears again under Multi, IonChamber, DoseDiode, DAPChamber, mA, Light,
        ' DAPCheckPlus and Dynalyzer. Rows are told apart by the sensor in each triple, not by the
        ' item type alone.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi1, Sensors.Digitizer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi2, Sensors.Digitizer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi3, Sensors.Digitizer, _deviceType))
        ' FullWidthHalfMax is added as a single row with no Roi variants. It ends the time and
        ' duration part of the Digitizer group.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, _deviceType))

        ' The pulse-count block follows the same four-row pattern: the base count and then one row
        ' for each of Roi1 to Roi3 on the Digitizer sensor.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCountRoi1, Sensors.Digitizer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCountRoi2, Sensors.Digitizer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCountRoi3, Sensors.Digitizer, _deviceType))

        ' PulseRate and its three Roi variants are listed right after the pulse counts and use the
        ' same Digitizer sensor and _deviceType.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRateRoi1, Sensors.Digitizer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRateRoi2, Sensors.Digitizer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRateRoi3, Sensors.Digitizer, _deviceType))

        ' The average pulse duration block ends the four-row Digitizer groups. The rows after it
        ' in this group are all single items with no Roi variants.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDurationRoi1, Sensors.Digitizer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDurationRoi2, Sensors.Digitizer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDurationRoi3, Sensors.Digitizer, _deviceType))

        ' AirPressure is used here with the Digitizer sensor, and it appears again later with
        ' IonChamber, DAPChamber and DAPCheckPlus. Because the sensor differs, each of those is a
        ' separate triple.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.AirPressure, Sensors.Digitizer, _deviceType))

        ' The two trigger items come as a pair with no Roi variants. Both are tied to the
        ' Digitizer sensor.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerSensor, Sensors.Digitizer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, _deviceType))

        ' ErrorMessage is the last Digitizer row before the Multi group starts. ConnectionType and
        ' SensorID are added for Digitizer much later, near the end of the list.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.ErrorMessage, Sensors.Digitizer, _deviceType))

        ' The Multi sensor rows start here, with KVAverage and its Roi variants. This block, the
        ' KVPPV block and the KiloVoltPeak block are listed again later under Dynalyzer, with only
        ' the sensor changed.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverageRoi1, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverageRoi2, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverageRoi3, Sensors.Multi, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPVRoi1, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPVRoi2, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPVRoi3, Sensors.Multi, _deviceType))

        ' The KVFftAveragekV block is the one kV block listed for Multi that has no matching block
        ' in the later Dynalyzer group.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekV, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekVRoi1, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekVRoi2, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekVRoi3, Sensors.Multi, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeakRoi1, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeakRoi2, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeakRoi3, Sensors.Multi, _deviceType))

        ' The Dose, DoseRate, PeakAverageRate, DosePerPulse and DosePermAs blocks added next under
        ' Multi are listed again under IonChamber and DoseDiode, each time with that group's
        ' sensor.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRoi1, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRoi2, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRoi3, Sensors.Multi, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRateRoi1, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRateRoi2, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRateRoi3, Sensors.Multi, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRate, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi1, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi2, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi3, Sensors.Multi, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulseRoi1, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulseRoi2, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulseRoi3, Sensors.Multi, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAsRoi1, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAsRoi2, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAsRoi3, Sensors.Multi, _deviceType))

        ' HVL and Filtration each get the usual four rows. Within this profile they appear only
        ' with the Multi sensor.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVLRoi1, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVLRoi2, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVLRoi3, Sensors.Multi, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.FiltrationRoi1, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.FiltrationRoi2, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.FiltrationRoi3, Sensors.Multi, _deviceType))

        ' TubeAnode and TubeFilter are single rows without Roi variants, tied to the Multi sensor.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, _deviceType))

        ' CalibrationTitle is a single row on Multi and is the only calibration item in the list.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.CalibrationTitle, Sensors.Multi, _deviceType))

        ' Multi ends with its own Duration block. The Serial row for Multi is added near the end
        ' of the list, not here.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi1, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi2, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi3, Sensors.Multi, _deviceType))

        ' The IonChamber rows start here and reuse the dose item types already listed for Multi.
        ' Since the sensor is IonChamber, these are different triples from the Multi rows above.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRoi1, Sensors.IonChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRoi2, Sensors.IonChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRoi3, Sensors.IonChamber, _deviceType))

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


        ' The ratio block DoseRatioICByAgms and its Roi variants is filed under the IonChamber
        ' sensor. It comes between the per-mAs block and the PeakAverageRate block, unlike the
        ' Multi group.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioICByAgms, Sensors.IonChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioICByAgmsRoi1, Sensors.IonChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioICByAgmsRoi2, Sensors.IonChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioICByAgmsRoi3, Sensors.IonChamber, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRate, Sensors.IonChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi1, Sensors.IonChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi2, Sensors.IonChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi3, Sensors.IonChamber, _deviceType))

        ' Temperature and AirPressure are single rows with no Roi variants. The DAPChamber and
        ' DAPCheckPlus groups also hold this pair, while the DLPChamber group has Temperature
        ' only.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.IonChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.AirPressure, Sensors.IonChamber, _deviceType))

        ' IonChamber ends with its Duration block. The Serial row for IonChamber is added near the
        ' end of the list.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.IonChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi1, Sensors.IonChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi2, Sensors.IonChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi3, Sensors.IonChamber, _deviceType))

        ' The DoseDiode group starts with the same four dose blocks as IonChamber, in the same
        ' order, with only the sensor changed.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, _deviceType))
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

        ' DoseDiode has two ratio blocks, DoseRatioDDByAgms and DoseRatioDDByIC, filed under the
        ' DoseDiode sensor. IonChamber has one ratio block, which sits under its own sensor.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgmsRoi1, Sensors.DoseDiode, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgmsRoi2, Sensors.DoseDiode, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgmsRoi3, Sensors.DoseDiode, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByIC, Sensors.DoseDiode, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByICRoi1, Sensors.DoseDiode, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByICRoi2, Sensors.DoseDiode, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByICRoi3, Sensors.DoseDiode, _deviceType))

        ' PeakAverageRate and Duration end the DoseDiode group, in the same relative order as in
        ' the IonChamber group.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRate, Sensors.DoseDiode, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi1, Sensors.DoseDiode, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi2, Sensors.DoseDiode, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRateRoi3, Sensors.DoseDiode, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.DoseDiode, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi1, Sensors.DoseDiode, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi2, Sensors.DoseDiode, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi3, Sensors.DoseDiode, _deviceType))

        ' The DAPChamber group uses the DoseAreaProduct item family: total, rate, per pulse and
        ' per mAs, each as a base row plus Roi1 to Roi3, so sixteen rows in all before the single
        ' items.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRoi1, Sensors.DAPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRoi2, Sensors.DAPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRoi3, Sensors.DAPChamber, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRateRoi1, Sensors.DAPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRateRoi2, Sensors.DAPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRateRoi3, Sensors.DAPChamber, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulseRoi1, Sensors.DAPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulseRoi2, Sensors.DAPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulseRoi3, Sensors.DAPChamber, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAs, Sensors.DAPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAsRoi1, Sensors.DAPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAsRoi2, Sensors.DAPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAsRoi3, Sensors.DAPChamber, _deviceType))

        ' Temperature and AirPressure again come as single rows, followed by the usual four
        ' Duration rows for this sensor.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.DAPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.AirPressure, Sensors.DAPChamber, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.DAPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi1, Sensors.DAPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi2, Sensors.DAPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi3, Sensors.DAPChamber, _deviceType))

        ' The mA sensor group has four Current rows, four CurrentRate rows and one extra
        ' OverallCurrentRate row with no Roi variants.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRoi1, Sensors.mA, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRoi2, Sensors.mA, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRoi3, Sensors.mA, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRateRoi1, Sensors.mA, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRateRoi2, Sensors.mA, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRateRoi3, Sensors.mA, _deviceType))
        ' OverallCurrentRate is the only single, non-Roi rate item in the mA group. It sits
        ' between the CurrentRate block and the Duration block.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.OverallCurrentRate, Sensors.mA, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.mA, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi1, Sensors.mA, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi2, Sensors.mA, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi3, Sensors.mA, _deviceType))

        ' The Light group lists LuminanceRate and IlluminanceRate, four rows each, before its
        ' Duration block.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.LuminanceRate, Sensors.Light, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.LuminanceRateRoi1, Sensors.Light, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.LuminanceRateRoi2, Sensors.Light, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.LuminanceRateRoi3, Sensors.Light, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.IlluminanceRate, Sensors.Light, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.IlluminanceRateRoi1, Sensors.Light, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.IlluminanceRateRoi2, Sensors.Light, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.IlluminanceRateRoi3, Sensors.Light, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Light, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi1, Sensors.Light, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi2, Sensors.Light, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi3, Sensors.Light, _deviceType))

        ' DAPCheckPlus reuses the DoseAreaProduct item types from DAPChamber, but only the total,
        ' rate and per-pulse blocks, with no per-mAs block. The rows are written back to back
        ' without blank separators, but the pattern is unchanged.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, _deviceType))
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
        ' The same Temperature, AirPressure and Duration rows as in the DAPChamber group, here
        ' tied to DAPCheckPlus.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.DAPCheckPlus, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.AirPressure, Sensors.DAPCheckPlus, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.DAPCheckPlus, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi1, Sensors.DAPCheckPlus, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi2, Sensors.DAPCheckPlus, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi3, Sensors.DAPCheckPlus, _deviceType))

        ' The Dynalyzer group repeats three of the Multi kV blocks (KVAverage, KVPPV and
        ' KiloVoltPeak) and then its own Duration block.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverageRoi1, Sensors.Dynalyzer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverageRoi2, Sensors.Dynalyzer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverageRoi3, Sensors.Dynalyzer, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPVRoi1, Sensors.Dynalyzer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPVRoi2, Sensors.Dynalyzer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPVRoi3, Sensors.Dynalyzer, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeakRoi1, Sensors.Dynalyzer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeakRoi2, Sensors.Dynalyzer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeakRoi3, Sensors.Dynalyzer, _deviceType))

        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Dynalyzer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi1, Sensors.Dynalyzer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi2, Sensors.Dynalyzer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DurationRoi3, Sensors.Dynalyzer, _deviceType))

        ' From here on the rows are mostly single identification items added after all measurement
        ' blocks. ConnectionType and SensorID are tied to the Digitizer sensor only.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.ConnectionType, Sensors.Digitizer, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.SensorID, Sensors.Digitizer, _deviceType))
        ' One Serial row is added for each sensor written in this run: Multi, IonChamber,
        ' DoseDiode, DAPChamber, Light, DAPCheckPlus and Dynalyzer. The DLPChamber Serial row is
        ' added separately at the very end.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.Multi, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.IonChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.DoseDiode, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.DAPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.Light, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.DAPCheckPlus, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.Dynalyzer, _deviceType))
        ' UserComment uses Sensors.Null, which ties it to none of the measuring sensors used
        ' above, while it still keeps _deviceType like the other device items.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, _deviceType))
        ' The DLPChamber group comes after the identification rows. It uses the DoseLengthProduct
        ' family: total, rate, per pulse and per mAs, each as a base row plus Roi1 to Roi3.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, _deviceType))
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
        ' DLPChamber has Temperature but no AirPressure or Duration rows, and its Serial row is
        ' the last entry added to Items.
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.DLPChamber, _deviceType))
        .Add(New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.DLPChamber, _deviceType))
      End With
      ' The ViewingProfile is built only after the With block has added every row, so it receives
      ' the fully populated data object. This is the only object the method returns.
      Return New ViewingProfile(profile)
    End Function

#End Region

#End Region

#End Region

  End Class

End Namespace
