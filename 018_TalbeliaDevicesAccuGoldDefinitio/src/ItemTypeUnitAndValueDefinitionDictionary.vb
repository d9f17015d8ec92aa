' Builds one shared, lazily created lookup table that maps each device item type to a pair: a
' newly constructed value object that fixes how the item's data is held, and the unit the item is
' expressed in. The Standard property is the only public way to reach it. Under a lock, Standard
' calls CreateStandard once; that method creates the instance, stores it in the shared field and
' then fills it through the private shared three-argument Add helper, which packs value and unit
' into a Tuple. Callers look up entries by ItemType and read Item1 as the value template and Item2
' as the unit. A separate constructor lets serialization rebuild independent copies that never
' replace the shared instance.
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

''' <summary>
''' Dictionary to specify units and types for device specific items.
''' </summary>
''' <seealso cref="Dictionary(Of TKey, TValue)" />
<Serializable()>
Public NotInheritable Class ItemTypeUnitAndValueDefinitionDictionary
    Inherits Dictionary(Of ItemType, Tuple(Of ValueBase, AtomUnit))

    ''' <summary>
    ''' The single instance of the dictionary.
    ''' </summary>
    Private Shared _singletonDictionary As ItemTypeUnitAndValueDefinitionDictionary = Nothing

    ''' <summary>
    ''' Guards the creation and reading of the single instance.
    ''' </summary>
    Private Shared ReadOnly _standardLock As New Object()

    ''' <summary>
    ''' Gets the standard instance of the dictionary.
    ''' </summary>
    ''' <value>
    ''' The standard dictonary.
    ''' </value>
    Public Shared ReadOnly Property Standard As ItemTypeUnitAndValueDefinitionDictionary
        Get
            ' The null check and the creation both run while the lock is held. So when several
            ' threads reach Standard before the instance exists, only the first runs
            ' CreateStandard, and the others wait and then find the field already set.
            SyncLock _standardLock
                ' The field starts as Nothing and nothing in this class sets it back to Nothing.
                ' So this branch runs again only if CreateStandard throws before its first line
                ' assigns the field.
                If _singletonDictionary Is Nothing Then
                    ' CreateStandard writes the new instance into _singletonDictionary itself
                    ' rather than returning it. That is why this call needs no assignment and why
                    ' the Return below reads the field.
                    CreateStandard()
                End If
            End SyncLock
            ' Every caller receives the same instance. Because it is an ordinary Dictionary,
            ' entries that one caller adds, replaces or removes are seen by all others, so treat
            ' the result as read-only unless that sharing is intended. Reading a key that was
            ' never added through the indexer raises KeyNotFoundException, so TryGetValue or
            ' ContainsKey suits item types that may be absent.
            Return _singletonDictionary
        End Get
    End Property

    ''' <summary>
    ''' Prevents a default instance of the <see cref="ItemTypeUnitAndValueDefinitionDictionary" /> class from being created.
    ''' </summary>
    Private Sub New()
        ' Being Private, this constructor limits normal creation to CreateStandard, and
        ' NotInheritable rules out subclasses calling it. Outside code therefore gets the table
        ' only through Standard or deserialization. The base call starts an empty dictionary with
        ' the default equality comparer for ItemType, so keys match by ItemType's own Equals and
        ' GetHashCode.
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Initializes a new deserialized instance of the <see cref="ItemTypeUnitAndValueDefinitionDictionary" /> class.
    ''' </summary>
    ''' <param name="inf"> The <see cref="System.Runtime.Serialization.SerializationInfo"/> containing the data. </param>
    ''' <param name="context"> The <see cref="System.Runtime.Serialization.StreamingContext"/> containing the source and destination of the serialized stream associated with the <see cref="ItemTypeUnitAndValueDefinitionDictionary" />. </param>
    Friend Sub New(inf As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        ' Dictionary implements ISerializable and rebuilds its entries from the SerializationInfo
        ' in this base constructor, so deserialization needs this constructor in addition to the
        ' Serializable attribute. The copy produced this way is a separate object: it is not
        ' stored in _singletonDictionary, and Standard keeps returning the instance built by
        ' CreateStandard.
        MyBase.New(inf, context)
    End Sub

    ''' <summary>
    ''' Creates the standard dictionary and stores the result in singletonDictionary.
    ''' </summary>
    Private Shared Sub CreateStandard()
        ' The instance must be stored in the field before any entry is added, because the shared
        ' Add helper writes through _singletonDictionary; adding first would hit Nothing and throw
        ' NullReferenceException. Because of this order, if any Add below throws, the field
        ' already holds the entries added up to that point. Later reads of Standard then return
        ' that instance without rebuilding it.
        _singletonDictionary = New ItemTypeUnitAndValueDefinitionDictionary
        ' Each entry receives its own New value object, so no two keys share a ValueBase instance.
        ' Numeric entries pass the same unit twice, once to the value constructor and once as the
        ' stored unit. In every entry of this method the two agree, and edits should keep them
        ' matching. For example, this key yields a Tuple whose Item1 is a ValueOfDouble built with
        ' 4 and StandardUnits.Second, and whose Item2 is StandardUnits.Second.
        Add(ItemTypes.ActualEndOfExposureDelay, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        ' Base units such as Second, Gray and Volt are taken from StandardUnits, while composed
        ' ones such as HectoPascal, AmpereSecond and GraySquareMeter come from UnitDefinitions.
        ' When changing an entry's unit, look in both places.
        Add(ItemTypes.AirPressure, New ValueOfDouble(4, UnitDefinitions.HectoPascal), UnitDefinitions.HectoPascal)
        ' Flags, text and other non-numeric items use a parameterless value constructor and are
        ' paired with StandardUnits.Empty. A consumer therefore cannot tell them from
        ' dimensionless numbers by the unit alone; the value type in Item1 makes the distinction.
        Add(ItemTypes.AirPressureIsFromDigitizer, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.AirPressureIsOutOfRange, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.ApplicationInformalVersion, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.ApplicationVersion, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.AveragekVIsOutOfRange, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.BackgroundThreshold, New ValueOfDouble(4, StandardUnits.GrayPerSecond), StandardUnits.GrayPerSecond)
        ' CalibrationDate is stored as text through ValueOfString, unlike StartTime further down,
        ' which uses ValueOfDateTime. This table attaches no date type to it.
        Add(ItemTypes.CalibrationDate, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.CalibrationGuid, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.CalibrationLab, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.CalibrationName, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.CalibrationReport, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.CalibrationTitle, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.CalibrationTitleRoi1, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.CalibrationTitleRoi2, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.CalibrationTitleRoi3, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.CanSetEndOfExposureDelay, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.ConnectionType, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.CorrectionGuid, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.CorrectionName, New ValueOfString(), StandardUnits.Empty)
        ' Current entries, both the AmpereSecond amounts and the Ampere rates from CurrentRate
        ' onward, pass 5 as the first constructor argument. Almost every other double entry passes
        ' 4, so a new current item should copy the 5 to stay consistent with its siblings.
        ' OverallCurrentRate further down follows the same rule.
        Add(ItemTypes.Current, New ValueOfDouble(5, UnitDefinitions.AmpereSecond), UnitDefinitions.AmpereSecond)
        Add(ItemTypes.CurrentPerPulse, New ValueOfDouble(5, UnitDefinitions.AmpereSecond), UnitDefinitions.AmpereSecond)
        ' Most measured quantities have a base entry plus Roi1, Roi2 and Roi3 variants that repeat
        ' its value type and unit. Each variant is a distinct key, so a new quantity needs one Add
        ' per region. A missing variant shows up as a failed lookup; nothing here falls back to
        ' the base entry.
        Add(ItemTypes.CurrentPerPulseRoi1, New ValueOfDouble(5, UnitDefinitions.AmpereSecond), UnitDefinitions.AmpereSecond)
        Add(ItemTypes.CurrentPerPulseRoi2, New ValueOfDouble(5, UnitDefinitions.AmpereSecond), UnitDefinitions.AmpereSecond)
        Add(ItemTypes.CurrentPerPulseRoi3, New ValueOfDouble(5, UnitDefinitions.AmpereSecond), UnitDefinitions.AmpereSecond)
        Add(ItemTypes.CurrentRate, New ValueOfDouble(5, StandardUnits.Ampere), StandardUnits.Ampere)
        Add(ItemTypes.CurrentRateMax, New ValueOfDouble(5, StandardUnits.Ampere), StandardUnits.Ampere)
        Add(ItemTypes.CurrentRateMin, New ValueOfDouble(5, StandardUnits.Ampere), StandardUnits.Ampere)
        Add(ItemTypes.CurrentRatePerPulse, New ValueOfDouble(5, StandardUnits.Ampere), StandardUnits.Ampere)
        Add(ItemTypes.CurrentRateRoi1, New ValueOfDouble(5, StandardUnits.Ampere), StandardUnits.Ampere)
        Add(ItemTypes.CurrentRateRoi2, New ValueOfDouble(5, StandardUnits.Ampere), StandardUnits.Ampere)
        Add(ItemTypes.CurrentRateRoi3, New ValueOfDouble(5, StandardUnits.Ampere), StandardUnits.Ampere)
        Add(ItemTypes.CurrentRoi1, New ValueOfDouble(5, UnitDefinitions.AmpereSecond), UnitDefinitions.AmpereSecond)
        Add(ItemTypes.CurrentRoi2, New ValueOfDouble(5, UnitDefinitions.AmpereSecond), UnitDefinitions.AmpereSecond)
        Add(ItemTypes.CurrentRoi3, New ValueOfDouble(5, UnitDefinitions.AmpereSecond), UnitDefinitions.AmpereSecond)
        ' Among the wave entries, only this one passes 5 as its first argument, matching the other
        ' current entries. The dose-area, dose-length, dose-rate and kV waves pass 4.
        Add(ItemTypes.CurrentWave, New ValueOfWave(5, StandardUnits.Ampere), StandardUnits.Ampere)
        Add(ItemTypes.DeltaSigmaSignalBad, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.DeltaSigmaSignalWorse, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.Description, New ValueOfString(), StandardUnits.Empty)
        ' As a worked lookup, Standard(ItemTypes.Dose).Item2 is StandardUnits.Gray and Item1 is a
        ' ValueOfDouble built with 4 and Gray. The same pairing, built as separate objects, is
        ' stored for DoseRoi1 to DoseRoi3, DosePerPulse with its regional variants, and TotalDose.
        Add(ItemTypes.Dose, New ValueOfDouble(4, StandardUnits.Gray), StandardUnits.Gray)
        Add(ItemTypes.DoseAreaProduct, New ValueOfDouble(4, UnitDefinitions.GraySquareMeter), UnitDefinitions.GraySquareMeter)
        ' The PermAs quantities use their own composed units from UnitDefinitions rather than
        ' being built from GraySquareMeter and AmpereSecond here. This table records only the unit
        ' and performs no conversion between entries.
        Add(ItemTypes.DoseAreaProductPermAs, New ValueOfDouble(4, UnitDefinitions.GraySquareMeterPermAs), UnitDefinitions.GraySquareMeterPermAs)
        Add(ItemTypes.DoseAreaProductPermAsRoi1, New ValueOfDouble(4, UnitDefinitions.GraySquareMeterPermAs), UnitDefinitions.GraySquareMeterPermAs)
        Add(ItemTypes.DoseAreaProductPermAsRoi2, New ValueOfDouble(4, UnitDefinitions.GraySquareMeterPermAs), UnitDefinitions.GraySquareMeterPermAs)
        Add(ItemTypes.DoseAreaProductPermAsRoi3, New ValueOfDouble(4, UnitDefinitions.GraySquareMeterPermAs), UnitDefinitions.GraySquareMeterPermAs)
        Add(ItemTypes.DoseAreaProductPerPulse, New ValueOfDouble(4, UnitDefinitions.GraySquareMeter), UnitDefinitions.GraySquareMeter)
        Add(ItemTypes.DoseAreaProductPerPulseRoi1, New ValueOfDouble(4, UnitDefinitions.GraySquareMeter), UnitDefinitions.GraySquareMeter)
        Add(ItemTypes.DoseAreaProductPerPulseRoi2, New ValueOfDouble(4, UnitDefinitions.GraySquareMeter), UnitDefinitions.GraySquareMeter)
        Add(ItemTypes.DoseAreaProductPerPulseRoi3, New ValueOfDouble(4, UnitDefinitions.GraySquareMeter), UnitDefinitions.GraySquareMeter)
        Add(ItemTypes.DoseAreaProductRate, New ValueOfDouble(4, UnitDefinitions.GraySquareMeterPerSecond), UnitDefinitions.GraySquareMeterPerSecond)
        ' Hold entries repeat the value type and unit of their base quantity.
        ' DoseAreaProductRateHold matches DoseAreaProductRate, and the same holds for
        ' DoseRateHold, FiltrationHold, HVLHold and KVAverageHold.
        Add(ItemTypes.DoseAreaProductRateHold, New ValueOfDouble(4, UnitDefinitions.GraySquareMeterPerSecond), UnitDefinitions.GraySquareMeterPerSecond)
        Add(ItemTypes.DoseAreaProductRateRoi1, New ValueOfDouble(4, UnitDefinitions.GraySquareMeterPerSecond), UnitDefinitions.GraySquareMeterPerSecond)
        Add(ItemTypes.DoseAreaProductRateRoi2, New ValueOfDouble(4, UnitDefinitions.GraySquareMeterPerSecond), UnitDefinitions.GraySquareMeterPerSecond)
        Add(ItemTypes.DoseAreaProductRateRoi3, New ValueOfDouble(4, UnitDefinitions.GraySquareMeterPerSecond), UnitDefinitions.GraySquareMeterPerSecond)
        ' The CurrentWave, DoseAreaProductRateWave, DoseLengthProductRateWave, DoseRateWave and
        ' KVWave entries use ValueOfWave rather than ValueOfDouble, with the same first argument and
        ' unit as their single-value counterparts.
        Add(ItemTypes.DoseAreaProductRateWave, New ValueOfWave(4, UnitDefinitions.GraySquareMeterPerSecond), UnitDefinitions.GraySquareMeterPerSecond)
        Add(ItemTypes.DoseAreaProductRoi1, New ValueOfDouble(4, UnitDefinitions.GraySquareMeter), UnitDefinitions.GraySquareMeter)
        Add(ItemTypes.DoseAreaProductRoi2, New ValueOfDouble(4, UnitDefinitions.GraySquareMeter), UnitDefinitions.GraySquareMeter)
        Add(ItemTypes.DoseAreaProductRoi3, New ValueOfDouble(4, UnitDefinitions.GraySquareMeter), UnitDefinitions.GraySquareMeter)
        Add(ItemTypes.DoseLengthProduct, New ValueOfDouble(4, UnitDefinitions.GrayMeter), UnitDefinitions.GrayMeter)
        Add(ItemTypes.DoseLengthProductPermAs, New ValueOfDouble(4, UnitDefinitions.GrayMeterPermAs), UnitDefinitions.GrayMeterPermAs)
        Add(ItemTypes.DoseLengthProductPermAsRoi1, New ValueOfDouble(4, UnitDefinitions.GrayMeterPermAs), UnitDefinitions.GrayMeterPermAs)
        Add(ItemTypes.DoseLengthProductPermAsRoi2, New ValueOfDouble(4, UnitDefinitions.GrayMeterPermAs), UnitDefinitions.GrayMeterPermAs)
        Add(ItemTypes.DoseLengthProductPermAsRoi3, New ValueOfDouble(4, UnitDefinitions.GrayMeterPermAs), UnitDefinitions.GrayMeterPermAs)
        Add(ItemTypes.DoseLengthProductPerPulse, New ValueOfDouble(4, UnitDefinitions.GrayMeter), UnitDefinitions.GrayMeter)
        Add(ItemTypes.DoseLengthProductPerPulseRoi1, New ValueOfDouble(4, UnitDefinitions.GrayMeter), UnitDefinitions.GrayMeter)
        Add(ItemTypes.DoseLengthProductPerPulseRoi2, New ValueOfDouble(4, UnitDefinitions.GrayMeter), UnitDefinitions.GrayMeter)
        Add(ItemTypes.DoseLengthProductPerPulseRoi3, New ValueOfDouble(4, UnitDefinitions.GrayMeter), UnitDefinitions.GrayMeter)
        Add(ItemTypes.DoseLengthProductRate, New ValueOfDouble(4, UnitDefinitions.GrayMeterPerSecond), UnitDefinitions.GrayMeterPerSecond)
        Add(ItemTypes.DoseLengthProductRateRoi1, New ValueOfDouble(4, UnitDefinitions.GrayMeterPerSecond), UnitDefinitions.GrayMeterPerSecond)
        Add(ItemTypes.DoseLengthProductRateRoi2, New ValueOfDouble(4, UnitDefinitions.GrayMeterPerSecond), UnitDefinitions.GrayMeterPerSecond)
        Add(ItemTypes.DoseLengthProductRateRoi3, New ValueOfDouble(4, UnitDefinitions.GrayMeterPerSecond), UnitDefinitions.GrayMeterPerSecond)
        Add(ItemTypes.DoseLengthProductRateWave, New ValueOfWave(4, UnitDefinitions.GrayMeterPerSecond), UnitDefinitions.GrayMeterPerSecond)
        Add(ItemTypes.DoseLengthProductRoi1, New ValueOfDouble(4, UnitDefinitions.GrayMeter), UnitDefinitions.GrayMeter)
        Add(ItemTypes.DoseLengthProductRoi2, New ValueOfDouble(4, UnitDefinitions.GrayMeter), UnitDefinitions.GrayMeter)
        Add(ItemTypes.DoseLengthProductRoi3, New ValueOfDouble(4, UnitDefinitions.GrayMeter), UnitDefinitions.GrayMeter)
        ' DosePermAs and its regional variants use UnitDefinitions.GrayPerMilliAs, whereas the
        ' area and length products use members spelled with PermAs. These are different members,
        ' so search for both spellings when changing these units.
        Add(ItemTypes.DosePermAs, New ValueOfDouble(4, UnitDefinitions.GrayPerMilliAs), UnitDefinitions.GrayPerMilliAs)
        Add(ItemTypes.DosePermAsRoi1, New ValueOfDouble(4, UnitDefinitions.GrayPerMilliAs), UnitDefinitions.GrayPerMilliAs)
        Add(ItemTypes.DosePermAsRoi2, New ValueOfDouble(4, UnitDefinitions.GrayPerMilliAs), UnitDefinitions.GrayPerMilliAs)
        Add(ItemTypes.DosePermAsRoi3, New ValueOfDouble(4, UnitDefinitions.GrayPerMilliAs), UnitDefinitions.GrayPerMilliAs)
        Add(ItemTypes.DosePerPulse, New ValueOfDouble(4, StandardUnits.Gray), StandardUnits.Gray)
        Add(ItemTypes.DosePerPulseRoi1, New ValueOfDouble(4, StandardUnits.Gray), StandardUnits.Gray)
        Add(ItemTypes.DosePerPulseRoi2, New ValueOfDouble(4, StandardUnits.Gray), StandardUnits.Gray)
        Add(ItemTypes.DosePerPulseRoi3, New ValueOfDouble(4, StandardUnits.Gray), StandardUnits.Gray)
        ' DoseRate and its Hold, Max, Min and regional variants all pair ValueOfDouble(4,
        ' GrayPerSecond) with GrayPerSecond. BackgroundThreshold, DynamicPulseThreshold, FWHMRate,
        ' OverallDoseRate and PeakAverageRate use the same pairing.
        Add(ItemTypes.DoseRate, New ValueOfDouble(4, StandardUnits.GrayPerSecond), StandardUnits.GrayPerSecond)
        Add(ItemTypes.DoseRateAndTimeMissingForWaveModeOff, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.DoseRateHold, New ValueOfDouble(4, StandardUnits.GrayPerSecond), StandardUnits.GrayPerSecond)
        Add(ItemTypes.DoseRateMax, New ValueOfDouble(4, StandardUnits.GrayPerSecond), StandardUnits.GrayPerSecond)
        Add(ItemTypes.DoseRateMin, New ValueOfDouble(4, StandardUnits.GrayPerSecond), StandardUnits.GrayPerSecond)
        Add(ItemTypes.DoseRateRoi1, New ValueOfDouble(4, StandardUnits.GrayPerSecond), StandardUnits.GrayPerSecond)
        Add(ItemTypes.DoseRateRoi2, New ValueOfDouble(4, StandardUnits.GrayPerSecond), StandardUnits.GrayPerSecond)
        Add(ItemTypes.DoseRateRoi3, New ValueOfDouble(4, StandardUnits.GrayPerSecond), StandardUnits.GrayPerSecond)
        Add(ItemTypes.DoseRateWave, New ValueOfWave(4, StandardUnits.GrayPerSecond), StandardUnits.GrayPerSecond)
        ' Ratio entries are doubles paired with StandardUnits.Empty, both in the value constructor
        ' and as the stored unit. KVFftTimeCompressionFactor and TotalDosePerDose follow the same
        ' pattern, so a ValueOfDouble with an Empty unit marks a plain number rather than an
        ' incomplete definition.
        Add(ItemTypes.DoseRatioDDByAgms, New ValueOfDouble(4, StandardUnits.Empty), StandardUnits.Empty)
        Add(ItemTypes.DoseRatioDDByAgmsRoi1, New ValueOfDouble(4, StandardUnits.Empty), StandardUnits.Empty)
        Add(ItemTypes.DoseRatioDDByAgmsRoi2, New ValueOfDouble(4, StandardUnits.Empty), StandardUnits.Empty)
        Add(ItemTypes.DoseRatioDDByAgmsRoi3, New ValueOfDouble(4, StandardUnits.Empty), StandardUnits.Empty)
        Add(ItemTypes.DoseRatioDDByIC, New ValueOfDouble(4, StandardUnits.Empty), StandardUnits.Empty)
        Add(ItemTypes.DoseRatioDDByICRoi1, New ValueOfDouble(4, StandardUnits.Empty), StandardUnits.Empty)
        Add(ItemTypes.DoseRatioDDByICRoi2, New ValueOfDouble(4, StandardUnits.Empty), StandardUnits.Empty)
        Add(ItemTypes.DoseRatioDDByICRoi3, New ValueOfDouble(4, StandardUnits.Empty), StandardUnits.Empty)
        Add(ItemTypes.DoseRatioICByAgms, New ValueOfDouble(4, StandardUnits.Empty), StandardUnits.Empty)
        Add(ItemTypes.DoseRatioICByAgmsRoi1, New ValueOfDouble(4, StandardUnits.Empty), StandardUnits.Empty)
        Add(ItemTypes.DoseRatioICByAgmsRoi2, New ValueOfDouble(4, StandardUnits.Empty), StandardUnits.Empty)
        Add(ItemTypes.DoseRatioICByAgmsRoi3, New ValueOfDouble(4, StandardUnits.Empty), StandardUnits.Empty)
        Add(ItemTypes.DoseRoi1, New ValueOfDouble(4, StandardUnits.Gray), StandardUnits.Gray)
        Add(ItemTypes.DoseRoi2, New ValueOfDouble(4, StandardUnits.Gray), StandardUnits.Gray)
        Add(ItemTypes.DoseRoi3, New ValueOfDouble(4, StandardUnits.Gray), StandardUnits.Gray)
        Add(ItemTypes.DriverVersion, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.Duration, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.DurationRoi1, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.DurationRoi2, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.DurationRoi3, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.DynamicPulseThreshold, New ValueOfDouble(4, StandardUnits.GrayPerSecond), StandardUnits.GrayPerSecond)
        ' The Empty item type gets a ValueEmpty with no unit, so a lookup of that key finds a
        ' defined entry instead of failing. It is the only use of ValueEmpty in the table.
        Add(ItemTypes.Empty, New ValueEmpty(), StandardUnits.Empty)
        Add(ItemTypes.EndOfExposureDelay, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.EndTimeRoi1, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.EndTimeRoi2, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.EndTimeRoi3, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.EngineVersion, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.ErrorMessage, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.ErrorMessageRoi1, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.ErrorMessageRoi2, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.ErrorMessageRoi3, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.ExtraAl, New ValueOfBoolean(), StandardUnits.Empty)
        ' Filtration and HVL entries, including their Hold and regional variants, are lengths
        ' paired with StandardUnits.Meter. No smaller length unit is chosen anywhere in this
        ' table.
        Add(ItemTypes.Filtration, New ValueOfDouble(4, StandardUnits.Meter), StandardUnits.Meter)
        Add(ItemTypes.FiltrationHold, New ValueOfDouble(4, StandardUnits.Meter), StandardUnits.Meter)
        Add(ItemTypes.FiltrationIsOutOfRange, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.FiltrationIsTooHigh, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.FiltrationIsTooHighRoi1, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.FiltrationIsTooHighRoi2, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.FiltrationIsTooHighRoi3, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.FiltrationIsTooLow, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.FiltrationIsTooLowRoi1, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.FiltrationIsTooLowRoi2, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.FiltrationIsTooLowRoi3, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.FiltrationRoi1, New ValueOfDouble(4, StandardUnits.Meter), StandardUnits.Meter)
        Add(ItemTypes.FiltrationRoi2, New ValueOfDouble(4, StandardUnits.Meter), StandardUnits.Meter)
        Add(ItemTypes.FiltrationRoi3, New ValueOfDouble(4, StandardUnits.Meter), StandardUnits.Meter)
        Add(ItemTypes.FirmwareVersion, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.FullResolutionWaveIsMissing, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.FullWidthHalfMax, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        ' Interval items use ValueOfTimeInterval instead of ValueOfDouble but keep the same
        ' two-argument shape with seconds. FWHMInterval, MainSignalInterval,
        ' PostMainSignalInterval, PreMainSignalInterval and PrePulseTimeInterval are the entries
        ' of this kind.
        Add(ItemTypes.FWHMInterval, New ValueOfTimeInterval(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.FWHMRate, New ValueOfDouble(4, StandardUnits.GrayPerSecond), StandardUnits.GrayPerSecond)
        Add(ItemTypes.HardwareVersion, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.HasProfileRoi, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.HVL, New ValueOfDouble(4, StandardUnits.Meter), StandardUnits.Meter)
        Add(ItemTypes.HVLHold, New ValueOfDouble(4, StandardUnits.Meter), StandardUnits.Meter)
        Add(ItemTypes.HVLRoi1, New ValueOfDouble(4, StandardUnits.Meter), StandardUnits.Meter)
        Add(ItemTypes.HVLRoi2, New ValueOfDouble(4, StandardUnits.Meter), StandardUnits.Meter)
        Add(ItemTypes.HVLRoi3, New ValueOfDouble(4, StandardUnits.Meter), StandardUnits.Meter)
        ' Illuminance uses StandardUnits.Lux, while the luminance entries further down use the
        ' composed UnitDefinitions.CandelaPerSquareMeter. The two families therefore draw their
        ' units from different sources.
        Add(ItemTypes.IlluminanceRate, New ValueOfDouble(4, StandardUnits.Lux), StandardUnits.Lux)
        Add(ItemTypes.IlluminanceRateRoi1, New ValueOfDouble(4, StandardUnits.Lux), StandardUnits.Lux)
        Add(ItemTypes.IlluminanceRateRoi2, New ValueOfDouble(4, StandardUnits.Lux), StandardUnits.Lux)
        Add(ItemTypes.IlluminanceRateRoi3, New ValueOfDouble(4, StandardUnits.Lux), StandardUnits.Lux)
        Add(ItemTypes.ImageVersion, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.IsComboModeEnabled, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.IsDAPModeEnabled, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.IsDDEnabled, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.IsDynamicStopTriggerEnabled, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.IsExtendedMeasurementMode, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.IsFreeRun, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.IsICEnabled, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.IsLongerThanWaveBuffer, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.IsLowDoseMode, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.IsLowDoseModeRoi1, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.IsLowDoseModeRoi2, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.IsLowDoseModeRoi3, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.IsMAEnabled, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.IsOutOfRange, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.IsPulsed, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.IsSlowRiseWaveModeEnabled, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.IsWaveModeEnabled, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.IsWaveTooNoisyForPulseDetection, New ValueOfBoolean(), StandardUnits.Empty)
        ' Voltage items such as KiloVoltPeak, KVAverage, KVMaximum, KVMinimum, KVPPV and
        ' KVFftRMSkVNoise are paired with StandardUnits.Volt. No kilovolt unit appears anywhere in
        ' this table.
        Add(ItemTypes.KiloVoltPeak, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KiloVoltPeakRoi1, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KiloVoltPeakRoi2, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KiloVoltPeakRoi3, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KVAverage, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KVAverageHold, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KVAverageRoi1, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KVAverageRoi2, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KVAverageRoi3, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KVDuration, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.KVFftAveragekV, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KVFftAveragekVRoi1, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KVFftAveragekVRoi2, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KVFftAveragekVRoi3, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KVFftInsufficientPoints, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVFftPeakRippleFrequency, New ValueOfDouble(4, StandardUnits.Hertz), StandardUnits.Hertz)
        Add(ItemTypes.KVFftPulseRepitionFrequency, New ValueOfDouble(4, StandardUnits.Hertz), StandardUnits.Hertz)
        Add(ItemTypes.KVFftRMSkVNoise, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KVFftTimeCompressionFactor, New ValueOfDouble(4, StandardUnits.Empty), StandardUnits.Empty)
        Add(ItemTypes.KVFftTooManyDropOuts, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVIsTooHigh, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVIsTooHighRoi1, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVIsTooHighRoi2, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVIsTooHighRoi3, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVIsTooLow, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVIsTooLowRoi1, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVIsTooLowRoi2, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVIsTooLowRoi3, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVIterationsReachedMaxLimit, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVMaximum, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KVMinimum, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KVPIsTooLow, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVPIsTooLowRoi1, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVPIsTooLowRoi2, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVPIsTooLowRoi3, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVPPV, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KVPPVISTooLow, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVPPVISTooLowRoi1, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVPPVISTooLowRoi2, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVPPVISTooLowRoi3, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.KVPPVRoi1, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KVPPVRoi2, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KVPPVRoi3, New ValueOfDouble(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.KVSecond, New ValueOfDouble(4, UnitDefinitions.VoltSecond), UnitDefinitions.VoltSecond)
        Add(ItemTypes.KVWave, New ValueOfWave(4, StandardUnits.Volt), StandardUnits.Volt)
        Add(ItemTypes.LibraryProfileId, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.LibraryProfileLabel, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.LibraryProfileLabelLong, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.LuminanceRate, New ValueOfDouble(4, UnitDefinitions.CandelaPerSquareMeter), UnitDefinitions.CandelaPerSquareMeter)
        Add(ItemTypes.LuminanceRateRoi1, New ValueOfDouble(4, UnitDefinitions.CandelaPerSquareMeter), UnitDefinitions.CandelaPerSquareMeter)
        Add(ItemTypes.LuminanceRateRoi2, New ValueOfDouble(4, UnitDefinitions.CandelaPerSquareMeter), UnitDefinitions.CandelaPerSquareMeter)
        Add(ItemTypes.LuminanceRateRoi3, New ValueOfDouble(4, UnitDefinitions.CandelaPerSquareMeter), UnitDefinitions.CandelaPerSquareMeter)
        Add(ItemTypes.MainSignalDuration, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        ' MainSignalInterval passes 3 as its first argument while the other interval entries pass
        ' 4. It and Temperature are the only entries that use 3.
        Add(ItemTypes.MainSignalInterval, New ValueOfTimeInterval(3, StandardUnits.Second), StandardUnits.Second)
        ' This key sits among the M entries although its name begins differently. Order has no
        ' effect on lookups, and callers cannot rely on a Dictionary's enumeration order, so an
        ' entry's position in this list carries no meaning.
        Add(ItemTypes.DeprecatedManualProfileFileName, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.MeasurementMode, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.MeasurementProfileFilePath, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.MeasurementProfileName, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.MeasurementStack, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.MeasurementTooShort, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.Modality, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.NoPaddle, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.NuggetControllerVersion, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.NuggetName, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.NuggetRawId, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.NuggetVersion, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.NuggetWifiMac, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.NuggetWifiVersion, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.OverallCurrentRate, New ValueOfDouble(5, StandardUnits.Ampere), StandardUnits.Ampere)
        Add(ItemTypes.OverallDoseAreaProductRate, New ValueOfDouble(4, UnitDefinitions.GraySquareMeterPerSecond), UnitDefinitions.GraySquareMeterPerSecond)
        Add(ItemTypes.OverallDoseLengthProductRate, New ValueOfDouble(4, UnitDefinitions.GrayMeterPerSecond), UnitDefinitions.GrayMeterPerSecond)
        Add(ItemTypes.OverallDoseRate, New ValueOfDouble(4, StandardUnits.GrayPerSecond), StandardUnits.GrayPerSecond)
        Add(ItemTypes.PartialMeasurement, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.PeakAverageRate, New ValueOfDouble(4, StandardUnits.GrayPerSecond), StandardUnits.GrayPerSecond)
        Add(ItemTypes.PeakAverageRateRoi1, New ValueOfDouble(4, StandardUnits.GrayPerSecond), StandardUnits.GrayPerSecond)
        Add(ItemTypes.PeakAverageRateRoi2, New ValueOfDouble(4, StandardUnits.GrayPerSecond), StandardUnits.GrayPerSecond)
        Add(ItemTypes.PeakAverageRateRoi3, New ValueOfDouble(4, StandardUnits.GrayPerSecond), StandardUnits.GrayPerSecond)
        Add(ItemTypes.PostMainSignalInterval, New ValueOfTimeInterval(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.PreMainSignalInterval, New ValueOfTimeInterval(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.PrePulseDetected, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.PrePulseDetectedRoi1, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.PrePulseDetectedRoi2, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.PrePulseDetectedRoi3, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.PrePulseDetectionEnabled, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.PrePulseDuration, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.PrePulseDurationRoi1, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.PrePulseDurationRoi2, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.PrePulseDurationRoi3, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.PrePulseTimeInterval, New ValueOfTimeInterval(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.ProfileLibraryVersion, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.PulseAverageDuration, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.PulseAverageDurationRoi1, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.PulseAverageDurationRoi2, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.PulseAverageDurationRoi3, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        ' Counts use ValueOfInteger without a unit. PulseCount, TotalPulseCount with its regional
        ' variants, and WaveBandwidthFilterHertz are the integer entries.
        Add(ItemTypes.PulseCount, New ValueOfInteger(), StandardUnits.Empty)
        Add(ItemTypes.PulseRate, New ValueOfDouble(4, StandardUnits.Hertz), StandardUnits.Hertz)
        Add(ItemTypes.PulseRateRoi1, New ValueOfDouble(4, StandardUnits.Hertz), StandardUnits.Hertz)
        Add(ItemTypes.PulseRateRoi2, New ValueOfDouble(4, StandardUnits.Hertz), StandardUnits.Hertz)
        Add(ItemTypes.PulseRateRoi3, New ValueOfDouble(4, StandardUnits.Hertz), StandardUnits.Hertz)
        Add(ItemTypes.PulseRepetitionPeriod, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.RawDataFileName, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.RawReanalyzeIsEnabled, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.RawReplayFile, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.RawReplayIsEnabled, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.RoiIsTooNarrow, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.RoiIsTooNarrowRoi1, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.RoiIsTooNarrowRoi2, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.RoiIsTooNarrowRoi3, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.SensorID, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.SensorIsPresent, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.Serial, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.SignalIsTooLow, New ValueOfBoolean(), StandardUnits.Empty)
        ' StartTime is held as a ValueOfDateTime with no unit, while StartTimeRoi1 to
        ' StartTimeRoi3 below are doubles in seconds. Regional variants therefore do not always
        ' mirror their base entry, and code that assumes a shared value type must check each key.
        Add(ItemTypes.StartTime, New ValueOfDateTime(), StandardUnits.Empty)
        Add(ItemTypes.StartTimeRoi1, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.StartTimeRoi2, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.StartTimeRoi3, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.SuppressWave, New ValueOfBoolean(), StandardUnits.Empty)
        ' Temperature uses StandardUnits.Celsius and passes 3 as its first argument, unlike the 4
        ' used by the neighbouring double entries.
        Add(ItemTypes.Temperature, New ValueOfDouble(3, StandardUnits.Celsius), StandardUnits.Celsius)
        Add(ItemTypes.TemperatureIsFromDigitizer, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.TemperatureIsOutOfRange, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.TotalDose, New ValueOfDouble(4, StandardUnits.Gray), StandardUnits.Gray)
        Add(ItemTypes.TotalDosePerDose, New ValueOfDouble(4, StandardUnits.Empty), StandardUnits.Empty)
        Add(ItemTypes.TotalDuration, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(ItemTypes.TotalPulseCount, New ValueOfInteger(), StandardUnits.Empty)
        Add(ItemTypes.TotalPulseCountRoi1, New ValueOfInteger(), StandardUnits.Empty)
        Add(ItemTypes.TotalPulseCountRoi2, New ValueOfInteger(), StandardUnits.Empty)
        Add(ItemTypes.TotalPulseCountRoi3, New ValueOfInteger(), StandardUnits.Empty)
        Add(ItemTypes.TriggerLevel, New ValueOfString(), StandardUnits.Empty)
        ' TriggerSensor is the only entry with ValueOfSensorType. Like the other parameterless
        ' value types, it carries StandardUnits.Empty.
        Add(ItemTypes.TriggerSensor, New ValueOfSensorType(), StandardUnits.Empty)
        Add(ItemTypes.TubeAnode, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.TubeFilter, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.Type, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.UseDapAsIcForQuickStart, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.UseDlpAsIcForQuickStart, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.UserComment, New ValueOfString(), StandardUnits.Empty)
        Add(ItemTypes.WasLowDoseModeUsed, New ValueOfBoolean(), StandardUnits.Empty)
        Add(ItemTypes.WaveBandwidthFilterHertz, New ValueOfInteger(), StandardUnits.Empty)
        Add(ItemTypes.WaveWarningMessage, New ValueOfString(), StandardUnits.Empty)
        ' From here the keys come from StandardItemTypes rather than ItemTypes, so the table also
        ' answers lookups for those keys. This key and ItemTypes.StartTime above are both added.
        ' Dictionary.Add throws ArgumentException for a key already present, so creation depends
        ' on the two comparing unequal under ItemType's equality.
        Add(StandardItemTypes.StartTime, New ValueOfDateTime(), StandardUnits.Empty)
        Add(StandardItemTypes.MeasurementHierarchicalIndex, New ValueOfString(), StandardUnits.Empty)
        ' The virtual measurement extraction times are doubles in seconds with the same 4 and unit
        ' pairing as the regional start and end times. StartTime, by contrast, is a date-time
        ' value without a unit.
        Add(StandardItemTypes.VirtualMeasurementExtractionEndTime, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        Add(StandardItemTypes.VirtualMeasurementExtractionStartTime, New ValueOfDouble(4, StandardUnits.Second), StandardUnits.Second)
        ' Every entry has to be added inside CreateStandard, because Standard never calls it again
        ' once the field is set. An Add made elsewhere later would change the shared instance
        ' outside the lock that guards its creation.
        Add(StandardItemTypes.VirtualMeasurementFlag, New ValueOfBoolean(), StandardUnits.Empty)
    End Sub

    ''' <summary>
    ''' Adds the specified key.
    ''' </summary>
    ''' <param name="key">The key.</param>
    ''' <param name="value">The value.</param>
    ''' <param name="unit">The unit.</param>
    Private Shared Overloads Sub Add(key As ItemType, value As ValueBase, unit As AtomUnit)
        ' Wrapping each pair in a Tuple keeps value and unit together under one key. System.Tuple
        ' exposes them as read-only Item1 and Item2, so a pairing can be replaced through the
        ' dictionary but not changed in place. This Shared method is declared Overloads with three
        ' parameters, so it sits beside the inherited two-argument instance Add rather than hiding
        ' it. It works only after CreateStandard has set the field, and a repeated key makes the
        ' base Add throw ArgumentException.
        _singletonDictionary.Add(key, New Tuple(Of ValueBase, AtomUnit)(value, unit))
    End Sub

End Class
