' Registers display formats for measurement values in dictionaries owned by the measurement
' framework's format factories. A private routine builds a set of numeric formats, each pinning an
' SI prefix and usually a digit count, and writes them into whatever dictionary it is given. The
' public routines apply that set to the standard, export or list dictionary, and the export and
' list routines then write finer-grained entries over some of it. Wave formats are added
' separately as stroke brushes keyed by wave type, sensor and the AccuGold USB device type. The
' class keeps no state of its own: every call writes into the factories' shared dictionaries, so
' the order of writes within a routine decides which entry a key ends up with.
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.Devices.AccuGold.Definitions
Imports System.Diagnostics.CodeAnalysis
Imports System.Windows.Media

Namespace CommonTypes
''' <summary>
''' Has only Shared members and holds no state; each routine acts on a factory dictionary.
''' </summary>
Public Class FormatDefinitions

    ''' <summary>
    ''' Applies the common set to the standard dictionary; the export and list dictionaries get the
    ''' same set through their own routines.
    ''' </summary>
    Public Shared Sub AppendCommonFormats()
        FormatDefinitions.AppendCommonFormats(StandardFormatFactory.StandardFormats)
    End Sub

    Public Shared Sub AppendCommonUnitConversionFormats()
        ' Adds kilopascal to the factory's unit-conversion collection; no other routine here
        ' writes to that collection.
        StandardFormatFactory.UnitConverconversions.AddOrSet(UnitDefinitions.KiloPascal)
    End Sub

    ''' <summary>
    ''' Takes the target dictionary as a parameter so one table of assignments serves the standard,
    ''' export and list dictionaries. Each format object is built once per call and passed to
    ''' AddOrSet for every key that uses it.
    ''' </summary>
    Private Shared Sub AppendCommonFormats(formatsDict As FormatDictionary)
        ' Pins the kilo prefix with one decimal digit; used for the kV item types and KVSecond.
        Dim formatWith3Digitsk = New FormatForValueOfNumeric() With {
            .ScaleMode = ScaleMode.ByFixPrefix,
            .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.Kilo),
            .DecimalDigits = 1}
        ' No prefix and zero decimal digits, for PulseCount and the peak ripple frequency.
        Dim formatWith0Digit = New FormatForValueOfNumeric() With {
            .ScaleMode = ScaleMode.ByFixPrefix,
            .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.None),
            .DecimalDigits = 0}
        Dim formatWith1Digitm = New FormatForValueOfNumeric() With {
            .ScaleMode = ScaleMode.ByFixPrefix,
            .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.Milli),
            .DecimalDigits = 1}
        Dim formatWith2Digitsm = New FormatForValueOfNumeric() With {
            .ScaleMode = ScaleMode.ByFixPrefix,
            .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.Milli),
            .DecimalDigits = 2}
        Dim formatWith3Digitsm = New FormatForValueOfNumeric() With {
            .ScaleMode = ScaleMode.ByFixPrefix,
            .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.Milli),
            .DecimalDigits = 3}
        ' Pins the milli prefix but leaves DecimalDigits unset, so the digit count is whatever
        ' FormatForValueOfNumeric has by default; used for the ampere and ampere-second units.
        Dim formatWithNoDigitsm = New FormatForValueOfNumeric() With {
            .ScaleMode = ScaleMode.ByFixPrefix,
            .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.Milli)
        }
        ' No prefix with two decimal digits, for the dose ratios, the pulse repetition frequency
        ' and the illuminance and luminance rates.
        Dim formatWithNoDigit = New FormatForValueOfNumeric() With {
            .ScaleMode = ScaleMode.ByFixPrefix,
            .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.None),
            .DecimalDigits = 2}
        ' Same prefix and digit settings as formatWithNoDigit, with UsePercentage set to False
        ' explicitly; assigned to the detector-by-detector dose ratios and TotalDosePerDose.
        Dim formatInPercent = New FormatForValueOfNumeric() With {
            .ScaleMode = ScaleMode.ByFixPrefix,
            .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.None),
            .DecimalDigits = 2,
            .UsePercentage = False}
        Dim formatWithOneDigit = New FormatForValueOfNumeric() With {
            .ScaleMode = ScaleMode.ByFixPrefix,
            .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.None),
            .DecimalDigits = 1}
        Dim formatWithFloatDigits = New FormatForValueOfNumeric() With {
            .ScaleMode = ScaleMode.ByFixPrefix,
            .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.None),
            .DecimalDigits = 2}
        ' Three decimal digits with no prefix, used only for the time compression factor.
        Dim formatWithThreeFloatDigits = New FormatForValueOfNumeric() With {
            .ScaleMode = ScaleMode.ByFixPrefix,
            .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.None),
            .DecimalDigits = 3
        }

        formatsDict.AddOrSet(ItemTypes.KVAverage, formatWith3Digitsk)
        formatsDict.AddOrSet(ItemTypes.KVAverageHold, formatWith3Digitsk)
        formatsDict.AddOrSet(ItemTypes.KVWave, formatWith3Digitsk)
        formatsDict.AddOrSet(ItemTypes.KVFftAveragekV, formatWith3Digitsk)
        formatsDict.AddOrSet(ItemTypes.PulseCount, formatWith0Digit)
        formatsDict.AddOrSet(ItemTypes.KVPPV, formatWith3Digitsk)
        formatsDict.AddOrSet(ItemTypes.KiloVoltPeak, formatWith3Digitsk)
        formatsDict.AddOrSet(ItemTypes.KVFftTimeCompressionFactor, formatWithThreeFloatDigits)
        formatsDict.AddOrSet(ItemTypes.PulseRate, formatWithOneDigit)
        formatsDict.AddOrSet(ItemTypes.KVFftPulseRepitionFrequency, formatWithNoDigit)
        formatsDict.AddOrSet(ItemTypes.KVFftPeakRippleFrequency, formatWith0Digit)
        formatsDict.AddOrSet(ItemTypes.DoseRatio, formatWithNoDigit)
        formatsDict.AddOrSet(ItemTypes.DoseRatioDiodeDose, formatWithNoDigit)
        formatsDict.AddOrSet(ItemTypes.DoseRatioIonChamberDose, formatWithNoDigit)
        formatsDict.AddOrSet(ItemTypes.DoseRatioKvDose, formatWithNoDigit)
        formatsDict.AddOrSet(ItemTypes.Temperature, formatWithOneDigit)
        formatsDict.AddOrSet(ItemTypes.AirPressure, formatWithFloatDigits)
        formatsDict.AddOrSet(ItemTypes.Current, formatWith3Digitsm)
        formatsDict.AddOrSet(ItemTypes.CurrentRate, formatWith3Digitsm)
        formatsDict.AddOrSet(ItemTypes.DoseRatioDDByAgms, formatInPercent)
        formatsDict.AddOrSet(ItemTypes.DoseRatioDDByAgmsRoi1, formatInPercent)
        formatsDict.AddOrSet(ItemTypes.DoseRatioDDByAgmsRoi2, formatInPercent)
        formatsDict.AddOrSet(ItemTypes.DoseRatioDDByAgmsRoi3, formatInPercent)
        formatsDict.AddOrSet(ItemTypes.DoseRatioDDByIC, formatInPercent)
        formatsDict.AddOrSet(ItemTypes.DoseRatioDDByICRoi1, formatInPercent)
        formatsDict.AddOrSet(ItemTypes.DoseRatioDDByICRoi2, formatInPercent)
        formatsDict.AddOrSet(ItemTypes.DoseRatioDDByICRoi3, formatInPercent)
        formatsDict.AddOrSet(ItemTypes.DoseRatioICByAgms, formatInPercent)
        formatsDict.AddOrSet(ItemTypes.DoseRatioICByAgmsRoi1, formatInPercent)
        formatsDict.AddOrSet(ItemTypes.DoseRatioICByAgmsRoi2, formatInPercent)
        formatsDict.AddOrSet(ItemTypes.DoseRatioICByAgmsRoi3, formatInPercent)
        formatsDict.AddOrSet(ItemTypes.TotalDosePerDose, formatInPercent)
        formatsDict.AddOrSet(ItemTypes.OverallCurrentRate, formatWith3Digitsm)
        ' These two entries are keyed by unit rather than by item type, using the unit overload of
        ' AddOrSet.
        formatsDict.AddOrSet(UnitDefinitions.AmpereSecond, formatWithNoDigitsm)
        formatsDict.AddOrSet(StandardUnits.Ampere, formatWithNoDigitsm)
        formatsDict.AddOrSet(ItemTypes.IlluminanceRate, formatWithNoDigit)
        formatsDict.AddOrSet(ItemTypes.LuminanceRate, formatWithNoDigit)
        formatsDict.AddOrSet(ItemTypes.EndOfExposureDelay, formatWithOneDigit)
        formatsDict.AddOrSet(ItemTypes.ActualEndOfExposureDelay, formatWithOneDigit)
        ' HVL gets two milli digits here; the export and list routines later replace this entry
        ' with five digits.
        formatsDict.AddOrSet(ItemTypes.HVL, formatWith2Digitsm)
        formatsDict.AddOrSet(ItemTypes.KVSecond, formatWith3Digitsk)
    End Sub

    Public Shared Sub AppendWaveFormats()

        ' Every wave brush uses alpha 162 of 255, so strokes are about 64 percent opaque (162 /
        ' 255 ≈ 0.635).
        Dim MultiWaveColorBrush = New SolidColorBrush(Color.FromArgb(a:=162,
                                                                     r:=53,
                                                                     g:=179,
                                                                     b:=202))
        ' DoseRateWave is registered below under several sensors, each with its own colour. This
        ' works because the sensor is part of the key.
        AddWaveFormat(ItemTypes.DoseRateWave,
                      Sensors.Multi,
                      MultiWaveColorBrush)

        Dim KVWaveColorBrush = New SolidColorBrush(Color.FromArgb(a:=162,
                                                                  r:=202,
                                                                  g:=53,
                                                                  b:=179))
        AddWaveFormat(ItemTypes.KVWave,
                      Sensors.Multi,
                      KVWaveColorBrush)

        ' One brush is shared by the ion-chamber, DAP-chamber and DLP-chamber waves, so those
        ' three draw in the same blue.
        Dim ICWaveColorBrush = New SolidColorBrush(GetIonChamberColor(162))
        AddWaveFormat(ItemTypes.DoseRateWave,
                      Sensors.IonChamber,
                      ICWaveColorBrush)
        AddWaveFormat(ItemTypes.DoseAreaProductRateWave,
                      Sensors.DAPChamber,
                      ICWaveColorBrush)
        AddWaveFormat(ItemTypes.DoseLengthProductRateWave,
                      Sensors.DLPChamber,
                      ICWaveColorBrush)

        Dim DDWaveColorBrush = New SolidColorBrush(GetDoseDiodeColor(162))
        AddWaveFormat(ItemTypes.DoseRateWave,
                      Sensors.DoseDiode,
                      DDWaveColorBrush)

        ' Positional arguments run alpha, red, green, blue, matching the named form used above.
        Dim accuGridWaveColorBrush = New SolidColorBrush(Color.FromArgb(162,
                                                                        51, 153, 102))
        AddWaveFormat(ItemTypes.DoseAreaProductRateWave,
                      Sensors.DAPCheckPlus,
                      accuGridWaveColorBrush)

        ' The Dynalyzer kV wave reuses the green brush of the DAPCheckPlus wave.
        AddWaveFormat(ItemTypes.KVWave,
                      Sensors.Dynalyzer,
                      accuGridWaveColorBrush)

    End Sub
    ''' <summary>
    ''' Builds the key from the wave type and sensor plus a fixed AccuGoldUsbDevice device type. Two
    ''' sensors therefore never collide for the same wave type, while a repeated pair overwrites the
    ''' earlier brush.
    ''' </summary>
    Private Shared Sub AddWaveFormat(waveType As ItemType,
                                sensorType As SensorType,
                                colorBrush As SolidColorBrush)
        Dim waveAsMeasurementItemIdentifier = New MeasurementItemIdentifierTriple(waveType,
                                                                                  sensorType,
                                                                                  DeviceTypes.AccuGoldUsbDevice)
        Dim waveFormat = New FormatForValueOfWave With {.StrokeColor = colorBrush}
        ' Writes straight into StandardFormats rather than into a passed-in dictionary, so wave
        ' formats are added only to the standard dictionary.
        StandardFormatFactory.StandardFormats.AddOrSet(itemIdentifier:=waveAsMeasurementItemIdentifier, format:=waveFormat)
    End Sub

    ''' <summary>
    ''' Color is a structure, so the local result is a copy of Colors.DarkOrange. Setting its alpha
    ''' changes only the returned value, not the shared named colour.
    ''' </summary>
    Private Shared Function GetDoseDiodeColor(alpha As Byte) As Color
        Dim result = Colors.DarkOrange
        result.A = alpha
        Return result
    End Function
    ''' <summary>
    ''' Same copy-then-set-alpha approach as the dose-diode colour, starting from blue.
    ''' </summary>
    Private Shared Function GetIonChamberColor(alpha As Byte) As Color
        Dim result = Colors.Blue
        result.A = alpha
        Return result
    End Function

    ''' <summary>
    ''' Fills the export dictionary: first the common set, then overrides for dose, voltage, HVL and
    ''' filtration.
    ''' </summary>
    <SuppressMessage("Globalization", "CA1303:Introduce string as resource", Justification:="Temporary fix")>
    Public Shared Sub AppendExportFormats()
        Dim formatsDict = ExportFormatFactory.StandardFormats

        ' The common set must be written first. Otherwise it would overwrite the five-digit HVL
        ' entries below with its two-digit format.
        AppendCommonFormats(formatsDict)
        ' Gray and gray per second get a fixed milli prefix but no DecimalDigits, so their digit
        ' count is the format's default.
        formatsDict. _
            AddOrSet(StandardUnits.Gray, New FormatForValueOfNumeric With {.ScaleMode = ScaleMode.ByFixPrefix,
            .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.Milli)})
        formatsDict. _
            AddOrSet(StandardUnits.GrayPerSecond, New FormatForValueOfNumeric With {.ScaleMode = ScaleMode.ByFixPrefix,
            .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.Milli)})
        ' Overrides the common HVL entry and adds the hold and ROI variants, all with five milli
        ' digits.
        formatsDict.AddOrSet(ItemTypes.HVL, FormatWithFiveDigitsAndMilliScaling)
        formatsDict.AddOrSet(ItemTypes.HVLHold, FormatWithFiveDigitsAndMilliScaling)
        formatsDict.AddOrSet(ItemTypes.HVLRoi1, FormatWithFiveDigitsAndMilliScaling)
        formatsDict.AddOrSet(ItemTypes.HVLRoi2, FormatWithFiveDigitsAndMilliScaling)
        formatsDict.AddOrSet(ItemTypes.HVLRoi3, FormatWithFiveDigitsAndMilliScaling)
        ' Keyed by the Volt unit with a fixed kilo prefix and one decimal digit, the same settings
        ' the common set gives the kV item types.
        formatsDict. _
            AddOrSet(StandardUnits.Volt, New FormatForValueOfNumeric _
                     With {.ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.Kilo),
                     .ScaleMode = ScaleMode.ByFixPrefix,
                     .DecimalDigits = 1})

        ' Filtration and its hold and ROI variants use a DisplayPrecision of 4 instead of a
        ' DecimalDigits count.
        formatsDict.AddOrSet(ItemTypes.Filtration, FormatWithPrecisionOfFourAndMilliScaling)
        formatsDict.AddOrSet(ItemTypes.FiltrationHold, FormatWithPrecisionOfFourAndMilliScaling)
        formatsDict.AddOrSet(ItemTypes.FiltrationRoi1, FormatWithPrecisionOfFourAndMilliScaling)
        formatsDict.AddOrSet(ItemTypes.FiltrationRoi2, FormatWithPrecisionOfFourAndMilliScaling)
        formatsDict.AddOrSet(ItemTypes.FiltrationRoi3, FormatWithPrecisionOfFourAndMilliScaling)
    End Sub

    ''' <summary>
    ''' Writes the same common set and the same overrides as the export routine, in the same order,
    ''' but into the list factory's dictionary.
    ''' </summary>
    Public Shared Sub AppendListFormats()
        Dim formatsDict = ListFormatFactory.ListFormats

        AppendCommonFormats(formatsDict)
        formatsDict. _
            AddOrSet(StandardUnits.Gray, New FormatForValueOfNumeric With {.ScaleMode = ScaleMode.ByFixPrefix,
            .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.Milli)})
        formatsDict. _
            AddOrSet(StandardUnits.GrayPerSecond, New FormatForValueOfNumeric _
                     With {.ScaleMode = ScaleMode.ByFixPrefix,
                     .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.Milli)})
        formatsDict. _
            AddOrSet(ItemTypes.HVL, FormatWithFiveDigitsAndMilliScaling)
        formatsDict. _
            AddOrSet(ItemTypes.HVLHold, FormatWithFiveDigitsAndMilliScaling)
        formatsDict. _
            AddOrSet(ItemTypes.HVLRoi1, FormatWithFiveDigitsAndMilliScaling)
        formatsDict. _
            AddOrSet(ItemTypes.HVLRoi2, FormatWithFiveDigitsAndMilliScaling)
        formatsDict. _
            AddOrSet(ItemTypes.HVLRoi3, FormatWithFiveDigitsAndMilliScaling)

        formatsDict. _
            AddOrSet(StandardUnits.Volt, New FormatForValueOfNumeric() With {
                .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.Kilo),
                .ScaleMode = ScaleMode.ByFixPrefix,
                .DecimalDigits = 1
        })

        formatsDict. _
            AddOrSet(ItemTypes.Filtration, FormatWithPrecisionOfFourAndMilliScaling)
        formatsDict.AddOrSet(ItemTypes.FiltrationHold, FormatWithPrecisionOfFourAndMilliScaling)
        formatsDict.AddOrSet(ItemTypes.FiltrationRoi1, FormatWithPrecisionOfFourAndMilliScaling)
        formatsDict.AddOrSet(ItemTypes.FiltrationRoi2, FormatWithPrecisionOfFourAndMilliScaling)
        formatsDict.AddOrSet(ItemTypes.FiltrationRoi3, FormatWithPrecisionOfFourAndMilliScaling)
    End Sub

    ''' <summary>
    ''' The getter returns a new instance on every read, so each AddOrSet call above receives a
    ''' distinct object.
    ''' </summary>
    Private Shared ReadOnly Property FormatWithFiveDigitsAndMilliScaling As Format
        Get
            Return New FormatForValueOfNumeric() With {
                .ScaleMode = ScaleMode.ByFixPrefix,
                .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.Milli),
                .DecimalDigits = 5
            }
        End Get
    End Property

    ''' <summary>
    ''' Sets DisplayPrecision rather than DecimalDigits, and like the property above it builds a
    ''' fresh instance on each read.
    ''' </summary>
    Private Shared ReadOnly Property FormatWithPrecisionOfFourAndMilliScaling As Format
        Get
            Return New FormatForValueOfNumeric() With {
                .ScaleMode = ScaleMode.ByFixPrefix,
                .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.Milli),
                .DisplayPrecision = 4
            }
        End Get
    End Property

End Class
End Namespace
