Imports System.Globalization
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Formats
    ''' <summary>
    ''' How the prefix of a numeric value is chosen. ByFixPrefix, FixedPrefix and Fixed all mean
    ''' the fixed prefix of the format.
    ''' </summary>
    Public Enum ScaleMode
        Automatic = 0
        ByFixPrefix = 1
        FixedPrefix = ByFixPrefix
        Fixed = ByFixPrefix
    End Enum

    ''' <summary>
    ''' Shows a number with its unit: the unit conversions chosen by the user
    ''' (StandardFormatFactory.UnitConverconversions) are applied first, then the value is shown
    ''' as a percentage, or scaled by a fixed SI prefix or by the one that brings it between 1 and
    ''' 1000, with DecimalDigits decimals, else with DisplayPrecision significant digits, else with
    ''' the significant digits of the value itself.
    ''' </summary>
    Public Class FormatForValueOfNumeric
        Inherits Format

        ''' <summary>
        ''' Significant digits of values that carry none (integers have none and show whole).
        ''' </summary>
        Private Const DefaultSignificantDigits As Integer = 4

        Public Property ScaleMode As ScaleMode = ScaleMode.Automatic

        Public Property ScaleModeFixPrefix As SIMetricPrefix = New SIMetricPrefix(MetricPrefix.None)

        ''' <summary>
        ''' Number of decimals; -1 (the default) when the digits follow the precision.
        ''' </summary>
        Public Property DecimalDigits As Integer = -1

        ''' <summary>
        ''' Significant digits shown when DecimalDigits is not set; 0 (the default) takes those of
        ''' the value.
        ''' </summary>
        Public Property DisplayPrecision As Integer

        ''' <summary>
        ''' Shows a ratio as a percentage (0.987 as 98.7 %).
        ''' </summary>
        Public Property UsePercentage As Boolean

        Public Overrides ReadOnly Property SupportsStringRepresentation As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides Function FormatToStringRepresentation(item As MeasurementItem, culture As CultureInfo) As FormattedMeasurementItemForStringRepresentation
            If culture Is Nothing Then culture = CultureInfo.CurrentCulture
            Dim number As Double
            Dim significantDigits As Integer
            If Not TryGetNumber(item.Result, number, significantDigits) Then
                Return New FormattedMeasurementItemForStringRepresentation(item, Me, If(item.Result Is Nothing, String.Empty, item.Result.ToString()), String.Empty)
            End If
            Dim unit As AtomUnit = If(TryCast(item.Result, IHaveAUnit)?.Unit, StandardUnits.Empty)
            ApplyConversions(number, unit, StandardFormatFactory.UnitConverconversions)
            Dim symbol = unit.Symbol

            If UsePercentage Then
                number *= 100
                symbol = "%"
            ElseIf ScaleMode = ScaleMode.ByFixPrefix Then
                number /= ScaleModeFixPrefix.Factor
                symbol = ScaleModeFixPrefix.PrefixSymbol & symbol
            ElseIf Not String.IsNullOrEmpty(symbol) Then
                Dim prefix = AutomaticPrefix(number)
                number /= prefix.Factor
                symbol = prefix.PrefixSymbol & symbol
            End If

            Return New FormattedMeasurementItemForStringRepresentation(item, Me, FormatNumber(number, significantDigits, culture), symbol)
        End Function

        Private Shared Function TryGetNumber(value As ValueBase, ByRef number As Double, ByRef significantDigits As Integer) As Boolean
            Dim doubleValue = TryCast(value, ValueOfDouble)
            If doubleValue IsNot Nothing Then
                number = doubleValue.Data
                significantDigits = If(doubleValue.SignificantDigits > 0, doubleValue.SignificantDigits, DefaultSignificantDigits)
                Return True
            End If
            Dim integerValue = TryCast(value, ValueOfInteger)
            If integerValue IsNot Nothing Then
                number = integerValue.Data
                significantDigits = 0
                Return True
            End If
            Return False
        End Function

        Private Function FormatNumber(number As Double, significantDigits As Integer, culture As CultureInfo) As String
            If Double.IsNaN(number) OrElse Double.IsInfinity(number) Then
                Return number.ToString(culture)
            End If
            If DecimalDigits >= 0 Then
                Return number.ToString("F" & DecimalDigits.ToString(CultureInfo.InvariantCulture), culture)
            End If
            Dim digits = If(DisplayPrecision > 0, DisplayPrecision, significantDigits)
            If digits <= 0 Then
                Return number.ToString("F0", culture)
            End If
            Dim magnitude = If(number = 0, 0, CInt(Math.Floor(Math.Log10(Math.Abs(number)))))
            Dim decimals = Math.Max(0, digits - 1 - magnitude)
            Dim rounded = Math.Round(number, Math.Min(decimals, 15), MidpointRounding.AwayFromZero)
            If magnitude >= digits Then
                Dim scale = Math.Pow(10, magnitude - digits + 1)
                rounded = Math.Round(number / scale, MidpointRounding.AwayFromZero) * scale
            End If
            Return rounded.ToString("F" & decimals.ToString(CultureInfo.InvariantCulture), culture)
        End Function

        ''' <summary>
        ''' The SI prefix (a power of 1000) that brings the number between 1 and 1000; none for 0.
        ''' </summary>
        Private Shared Function AutomaticPrefix(number As Double) As SIMetricPrefix
            If number = 0 OrElse Double.IsNaN(number) OrElse Double.IsInfinity(number) Then
                Return New SIMetricPrefix(0)
            End If
            Dim exponent = CInt(Math.Floor(Math.Log10(Math.Abs(number)) / 3)) * 3
            exponent = Math.Max(-24, Math.Min(24, exponent))
            Return New SIMetricPrefix(exponent)
        End Function

        ''' <summary>
        ''' Applies the conversion of the unit itself, else those of the parts of a composed unit
        ''' (Gy/s with röntgen and minutes gives R/min).
        ''' </summary>
        Friend Shared Sub ApplyConversions(ByRef number As Double, ByRef unit As AtomUnit, conversions As UnitConversionDictionary)
            Dim own As ConversionUnit = Nothing
            If conversions.TryGetValue(unit, own) Then
                number = own.ConvertFromOriginal(number)
                unit = own
                Return
            End If
            Dim composed = TryCast(unit, Unit)
            If composed Is Nothing OrElse composed.Parts.Count = 0 Then Return
            If Not composed.Parts.Any(Function(p) conversions.ContainsKey(p.Unit)) Then Return
            Dim parts = composed.Parts.Select(Function(p)
                                                  Dim conversion As ConversionUnit = Nothing
                                                  If conversions.TryGetValue(p.Unit, conversion) Then
                                                      Return New UnitWithExponent(conversion, p.Exponent)
                                                  End If
                                                  Return p
                                              End Function).ToArray()
            Dim converted As New Unit(composed.Prefix, parts)
            number = composed.ConvertTo(number, converted)
            unit = converted
        End Sub
    End Class
End Namespace
