Namespace Units

    ''' <summary>
    ''' A unit that stands for another one on display: a value in the original unit becomes
    ''' (value · factor + offset) / prefix factor in this one. Examples: 1 hPa = 0.1 kPa (factor
    ''' 0.1), 1 m² = 10000 cm² (factor 10000), 120 s = 2 min (prefix "min" of factor 60). Inside a
    ''' composed unit the part is scaled by the same factor raised to its exponent (Gy/s to Gy/min
    ''' multiplies by 60), without offset.
    ''' </summary>
    <DataContract(Namespace:="http://ns.obdedex.de/MMF/")>
    Public Class ConversionUnit
        Inherits AtomUnit

        Public Sub New(name As String, symbol As String, factor As Double, offset As Double, prefix As SIMetricPrefix, originalUnit As AtomUnit)
            MyBase.New(name, symbol)
            _conversionFactor = factor
            _offset = offset
            _prefix = prefix
            _originalUnit = originalUnit
        End Sub

        <DataMember(Name:="ConversionFactor")>
        Private _conversionFactor As Double

        Public ReadOnly Property ConversionFactor As Double
            Get
                Return _conversionFactor
            End Get
        End Property
        <DataMember(Name:="Offset")>
        Private _offset As Double

        Public ReadOnly Property Offset As Double
            Get
                Return _offset
            End Get
        End Property
        <DataMember(Name:="Prefix")>
        Private _prefix As SIMetricPrefix

        Public ReadOnly Property Prefix As SIMetricPrefix
            Get
                Return _prefix
            End Get
        End Property
        <DataMember(Name:="OriginalUnit")>
        Private _originalUnit As AtomUnit

        Public ReadOnly Property OriginalUnit As AtomUnit
            Get
                Return _originalUnit
            End Get
        End Property

        ''' <summary>
        ''' A value in the original unit expressed in this unit.
        ''' </summary>
        Public Function ConvertFromOriginal(value As Double) As Double
            Return (value * ConversionFactor + Offset) / Prefix.Factor
        End Function

        Public Overrides ReadOnly Property Factor As Double
            Get
                Return OriginalUnit.Factor * Prefix.Factor / ConversionFactor
            End Get
        End Property

        Public Overrides ReadOnly Property CoherentSymbol As String
            Get
                Return OriginalUnit.CoherentSymbol
            End Get
        End Property

        Friend Function WithoutOffset() As ConversionUnit
            If Offset = 0 Then Return Me
            Return New ConversionUnit(Name, Symbol, ConversionFactor, 0, Prefix, OriginalUnit)
        End Function

    End Class

End Namespace
