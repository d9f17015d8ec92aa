' Registers display formats for item types, units and wave plots in shared format dictionaries
' from the measurement framework. AppendCommonFormats fills a dictionary with fixed-prefix numeric
' formats. The public overload targets StandardFormatFactory.StandardFormats, and
' AppendExportFormats reuses it on ExportFormatFactory.StandardFormats before adding export-only
' unit and item formats. AppendWaveFormats writes stroke colours into the standard dictionary. It
' also writes a KVWave entry, which AppendCommonFormats sets as well, so if AddOrSet replaces
' existing entries, the call order decides which format KVWave keeps there.
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Formats
Imports System.Windows.Media
Imports Obdedex.MeasurementFramework.Util.Assertion
Imports Talbelia.Devices.My
Imports Obdedex.MeasurementFramework

''' <summary>Registers the formats for AG item types.</summary>
Public Class FormatDefinitions

    Public Shared Sub AppendCommonFormats()
        AppendCommonFormats(StandardFormatFactory.StandardFormats)
    End Sub

    Private Shared Sub AppendCommonFormats(ByVal formatsDict As FormatDictionary)

        ' Fixed kilo prefix with one decimal, so 28500 in base units is shown at the kilo prefix
        ' as 28.5; used below for the kV items.
        Dim format1DigitSIByDefault As FormatForValueOfNumeric = New FormatForValueOfNumeric
        format1DigitSIByDefault.ScaleMode = ScaleMode.FixedPrefix
        format1DigitSIByDefault.ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.kKilo)
        format1DigitSIByDefault.DecimalDigits = 1
        Dim formatKilo As FormatForValueOfNumeric = format1DigitSIByDefault

        ' Despite the variable name, the prefix is One, so values are not scaled and show no
        ' fractional digits; this is used for pulse count and peak ripple frequency.
        Dim formatKiloZeroDigits As FormatForValueOfNumeric = New FormatForValueOfNumeric
        formatKiloZeroDigits.ScaleMode = ScaleMode.FixedPrefix
        formatKiloZeroDigits.ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.One)
        formatKiloZeroDigits.DecimalDigits = 0
        Dim formatZeroDigits As FormatForValueOfNumeric = formatKiloZeroDigits

        ' Milli prefix with one decimal, so 0.0254 in base units is shown at the milli prefix as
        ' 25.4.
        Dim formatMilliAmpere1Digits As FormatForValueOfNumeric = New FormatForValueOfNumeric
        formatMilliAmpere1Digits.ScaleMode = ScaleMode.FixedPrefix
        formatMilliAmpere1Digits.ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.kMilli)
        formatMilliAmpere1Digits.DecimalDigits = 1
        Dim formatMilliAmpere As FormatForValueOfNumeric = formatMilliAmpere1Digits

        ' Milli prefix, with DecimalDigits left at its default; this is registered under the
        ' AmpereSecond and Ampere units rather than under item types.
        Dim formatPicoAmpereSeconds As FormatForValueOfNumeric = New FormatForValueOfNumeric
        formatPicoAmpereSeconds.ScaleMode = ScaleMode.FixedPrefix
        formatPicoAmpereSeconds.ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.kMilli)
        Dim formatPicoAmpereSecond As FormatForValueOfNumeric = formatPicoAmpereSeconds

        ' Unscaled value with two decimals; used for the plain dose ratios, the pulse repetition
        ' frequency and the illuminance and luminance rates.
        Dim ratioFormat As FormatForValueOfNumeric = New FormatForValueOfNumeric
        ratioFormat.ScaleMode = ScaleMode.FixedPrefix
        ratioFormat.ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.One)
        ratioFormat.DecimalDigits = 2

        ' Same settings as ratioFormat, except that UsePercentage is set explicitly to False; only
        ' the cross-sensor dose ratios and the duty cycle use it.
        Dim ratioFormatMultiPercent As FormatForValueOfNumeric = New FormatForValueOfNumeric
        ratioFormatMultiPercent.UsePercentage = False
        ratioFormatMultiPercent.ScaleMode = ScaleMode.FixedPrefix
        ratioFormatMultiPercent.ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.One)
        ratioFormatMultiPercent.DecimalDigits = 2

        Dim ratioFormat1Digit As FormatForValueOfNumeric = New FormatForValueOfNumeric
        ratioFormat1Digit.ScaleMode = ScaleMode.FixedPrefix
        ratioFormat1Digit.ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.One)
        ratioFormat1Digit.DecimalDigits = 1

        ' Three decimals, used only for the FFT time compression factor.
        Dim ratioFormat3Digits As FormatForValueOfNumeric = New FormatForValueOfNumeric
        ratioFormat3Digits.ScaleMode = ScaleMode.FixedPrefix
        ratioFormat3Digits.ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.One)
        ratioFormat3Digits.DecimalDigits = 3

        ' One format setting may be registered under several keys, so changing a setting above
        ' affects every item type listed with it.
        formatsDict.AddOrSet(ItemTypes.KVAverage, formatKilo)
        formatsDict.AddOrSet(ItemTypes.KVWave, formatKilo)
        formatsDict.AddOrSet(ItemTypes.KVFftAveragekV, formatKilo)
        formatsDict.AddOrSet(ItemTypes.PulseCount, formatZeroDigits)
        formatsDict.AddOrSet(ItemTypes.KVPPV, formatKilo)
        formatsDict.AddOrSet(ItemTypes.KiloVoltPeak, formatKilo)
        formatsDict.AddOrSet(ItemTypes.KVFftTimeCompressionFactor, ratioFormat3Digits)
        formatsDict.AddOrSet(ItemTypes.PulseRate, ratioFormat1Digit)
        formatsDict.AddOrSet(ItemTypes.KVFftPulseRepitionFrequency, ratioFormat)
        formatsDict.AddOrSet(ItemTypes.KVFftPeakRippleFrequency, formatZeroDigits)
        formatsDict.AddOrSet(ItemTypes.KVFftZeroToPeakRipple, formatKilo)
        formatsDict.AddOrSet(ItemTypes.DoseRatio, ratioFormat)
        formatsDict.AddOrSet(ItemTypes.DoseRatioDiodeDose, ratioFormat)
        formatsDict.AddOrSet(ItemTypes.DoseRatioIonChamberDose, ratioFormat)
        formatsDict.AddOrSet(ItemTypes.DoseRatioKvDose, ratioFormat)
        formatsDict.AddOrSet(ItemTypes.Temperature, ratioFormat1Digit)
        formatsDict.AddOrSet(ItemTypes.AirPressure, ratioFormat1Digit)
        formatsDict.AddOrSet(ItemTypes.Current, formatMilliAmpere)
        formatsDict.AddOrSet(ItemTypes.CurrentRate, formatMilliAmpere)
        formatsDict.AddOrSet(ItemTypes.DoseRatioAgmsByDD, ratioFormatMultiPercent)
        formatsDict.AddOrSet(ItemTypes.DoseRatioAgmsByIC, ratioFormatMultiPercent)
        formatsDict.AddOrSet(ItemTypes.DoseRatioDDByAgms, ratioFormatMultiPercent)
        formatsDict.AddOrSet(ItemTypes.DoseRatioDDByIC, ratioFormatMultiPercent)
        formatsDict.AddOrSet(ItemTypes.DoseRatioICByAgms, ratioFormatMultiPercent)
        formatsDict.AddOrSet(ItemTypes.DoseRatioICByDD, ratioFormatMultiPercent)
        formatsDict.AddOrSet(ItemTypes.TotalDosePerDose, ratioFormatMultiPercent)
        formatsDict.AddOrSet(ItemTypes.DosePerTotalDose, ratioFormatMultiPercent)
        formatsDict.AddOrSet(ItemTypes.PulseDutyCylce, ratioFormatMultiPercent)
        ' These two keys are units, not item types, so these entries belong to the unit key space
        ' of the dictionary.
        formatsDict.AddOrSet(UnitDefinitions.AmpereSecond, formatPicoAmpereSecond)
        formatsDict.AddOrSet(StandardUnits.Ampere, formatPicoAmpereSecond)
        formatsDict.AddOrSet(ItemTypes.IlluminanceRate, ratioFormat)
        formatsDict.AddOrSet(ItemTypes.LuminanceRate, ratioFormat)
    End Sub


    ''' <summary>
    ''' General stroke colours are keyed by item type alone. More specific ones are keyed by a
    ''' triple of item type, sensor and device for the AccuGold ion chamber and dose diode waves.
    ''' Every colour uses an alpha of 162 out of 255, about 64 percent opacity.
    ''' </summary>
    Public Shared Sub AppendWaveFormats()
        Dim standardFormatsDict As FormatDictionary = StandardFormatFactory.StandardFormats

        standardFormatsDict.AddOrSet(ItemTypes.DoseRateWave, New FormatForValueOfWave With {.StrokeColor = New SolidColorBrush(Color.FromArgb(162, 53, 179, 202))})
        standardFormatsDict.AddOrSet(ItemTypes.KVWave, New FormatForValueOfWave With {.StrokeColor = New SolidColorBrush(Color.FromArgb(162, 202, 53, 179))})

        ' The triple key narrows the dose-rate wave colour to readings from the ion chamber sensor
        ' on the AccuGold device.
        Dim doseRateWaveICTriple As MeasurementItemIdentifierTriple = New MeasurementItemIdentifierTriple(ItemTypes.DoseRateWave, Sensors.IonChamber, DeviceTypes.AccuGoldDevice)
        standardFormatsDict.AddOrSet(doseRateWaveICTriple, New FormatForValueOfWave With {.StrokeColor = New SolidColorBrush(GetIonChamberColor(162))})

        Dim doseRateWaveDoseDiodeTriple As MeasurementItemIdentifierTriple = New MeasurementItemIdentifierTriple(ItemTypes.DoseRateWave, Sensors.DoseDiode, DeviceTypes.AccuGoldDevice)
        standardFormatsDict.AddOrSet(doseRateWaveDoseDiodeTriple, New FormatForValueOfWave With {.StrokeColor = New SolidColorBrush(GetDoseDiodeColor(162))})
    End Sub

    ''' <summary>
    ''' Color is a WPF structure, so the local copy receives the new alpha and the shared
    ''' Colors.DarkOrange value stays unchanged.
    ''' </summary>
    Private Shared Function GetDoseDiodeColor(ByVal alpha As Byte) As Color
        Dim strokeColor As Color = Colors.DarkOrange
        strokeColor.A = alpha
        Return strokeColor
    End Function

    Private Shared Function GetIonChamberColor(ByVal alpha As Byte) As Color
        Dim strokeColor As Color = Colors.Blue
        strokeColor.A = alpha
        Return strokeColor
    End Function

    ''' <summary>
    ''' Runs the common formats on the export dictionary first and then adds export-only entries.
    ''' For example, with the milli prefix, 0.0021 Gy is exported at the milli prefix as 2.1.
    ''' Filtration and HVL keep five decimals, so 0.0025 in base units becomes 2.50000 at the milli
    ''' prefix.
    ''' </summary>
    Public Shared Sub AppendExportFormats()
        Dim defaultFormats As FormatDictionary = ExportFormatFactory.StandardFormats
        AppendCommonFormats(defaultFormats)

        ' No DecimalDigits is set here, so Gray and GrayPerSecond export with the format's default
        ' digit count.
        defaultFormats.AddOrSet(StandardUnits.Gray, New FormatForValueOfNumeric() With {.ScaleMode = ScaleMode.FixedPrefix, _
                                                                                        .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.kMilli)})

        defaultFormats.AddOrSet(StandardUnits.GrayPerSecond, New FormatForValueOfNumeric() With {.ScaleMode = ScaleMode.FixedPrefix, _
                                                                                                 .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.kMilli)})

        defaultFormats.AddOrSet(ItemTypes.Filtration, New FormatForValueOfNumeric() With {.ScaleMode = ScaleMode.FixedPrefix, _
                                                        .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.kMilli), _
                                                        .DecimalDigits = 5})

        defaultFormats.AddOrSet(ItemTypes.HVL, New FormatForValueOfNumeric() With {.ScaleMode = ScaleMode.FixedPrefix, _
                                                        .ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.kMilli), _
                                                        .DecimalDigits = 5})

    End Sub
End Class
