Namespace Units

    ''' <summary>
    ''' A unit with a name and a symbol. Units are equal when their symbols are, whichever object
    ''' holds them; a unit built from parts has the symbol composed from them.
    ''' </summary>
    <DataContract(Namespace:="http://ns.obdedex.de/MMF/")>
    <KnownType(GetType(Unit))>
    <KnownType(GetType(ConversionUnit))>
    Public Class AtomUnit

        <DataMember(Name:="Name")>
        Private _name As String
        <DataMember(Name:="Symbol")>
        Private _symbol As String

        Public Sub New(name As String, symbol As String)
            _name = name
            _symbol = symbol
        End Sub

        Public Overridable ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public Overridable ReadOnly Property Symbol As String
            Get
                Return _symbol
            End Get
        End Property

        ''' <summary>
        ''' Factor from this unit to its coherent unit (no prefixes, no conversions): 1 here.
        ''' </summary>
        Public Overridable ReadOnly Property Factor As Double
            Get
                Return 1.0
            End Get
        End Property

        ''' <summary>
        ''' Symbol of the coherent unit this unit is a multiple of.
        ''' </summary>
        Public Overridable ReadOnly Property CoherentSymbol As String
            Get
                Return Symbol
            End Get
        End Property

        Public Function ToUnitWithExponent(Optional exponent As Integer = 1) As UnitWithExponent
            Return New UnitWithExponent(Me, exponent)
        End Function

        ''' <summary>
        ''' The value given in this unit expressed in the target unit (e.g. 5 mGy is 0.005 Gy).
        ''' </summary>
        ''' <exception cref="InvalidOperationException">The units are not multiples of one coherent unit.</exception>
        Public Function ConvertTo(value As Double, target As AtomUnit) As Double
            If CoherentSymbol <> target.CoherentSymbol Then
                Throw New InvalidOperationException($"{Symbol} cannot be converted to {target.Symbol}.")
            End If
            Return value * Factor / target.Factor
        End Function

        ''' <summary>
        ''' The value given in this unit after the conversion is applied: changed where this unit is,
        ''' or holds, the conversion's original unit; unchanged otherwise.
        ''' </summary>
        Public Overridable Function Convert(value As Double, conversion As ConversionUnit) As Double
            If Equals(conversion.OriginalUnit) Then Return conversion.ConvertFromOriginal(value)
            Return value
        End Function

        ''' <summary>
        ''' The symbol after the conversion is applied (the conversion's symbol in place of its
        ''' original unit).
        ''' </summary>
        Public Overridable Function ConvertSymbol(conversion As ConversionUnit) As String
            If Equals(conversion.OriginalUnit) Then Return conversion.Symbol
            Return Symbol
        End Function

        ''' <summary>
        ''' Whether the conversion changes this unit.
        ''' </summary>
        Public Overridable Function IsConvertedBy(conversion As ConversionUnit) As Boolean
            Return Equals(conversion.OriginalUnit)
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other = TryCast(obj, AtomUnit)
            Return other IsNot Nothing AndAlso String.Equals(other.Symbol, Symbol, StringComparison.Ordinal)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return If(Symbol, "").GetHashCode()
        End Function

        Public Shared Operator =(left As AtomUnit, right As AtomUnit) As Boolean
            Return Object.Equals(left, right)
        End Operator

        Public Shared Operator <>(left As AtomUnit, right As AtomUnit) As Boolean
            Return Not Object.Equals(left, right)
        End Operator

        Public Overrides Function ToString() As String
            Return Symbol
        End Function

    End Class

End Namespace
