Namespace Units

    ''' <summary>
    ''' A unit composed of parts with exponents and an optional prefix, e.g. Gy·m²/s or mA·s. Its
    ''' symbol and name are composed from the parts unless given.
    ''' </summary>
    <DataContract(Namespace:="http://ns.obdedex.de/MMF/")>
    Public Class Unit
        Inherits AtomUnit

        ''' <summary>
        ''' Every constructor sets a prefix: the parts-only and the named constructors use New
        ''' SIMetricPrefix(0), and Factor always multiplies in its factor.
        ''' </summary>
        <DataMember(Name:="Prefix")>
        Private _prefix As SIMetricPrefix
        ''' <summary>
        ''' Order is kept as given, and the composed symbol and name list the parts in this order
        ''' within the numerator and within the denominator.
        ''' </summary>
        <DataMember(Name:="Parts")>
        Private _parts As List(Of UnitWithExponent)
        ''' <summary>
        ''' Symbol and name are fixed once in the constructor and serialized as they are, so they
        ''' are not rebuilt from the parts later.
        ''' </summary>
        <DataMember(Name:="ComposedSymbol")>
        Private _symbol As String
        <DataMember(Name:="ComposedName")>
        Private _name As String

        Public Sub New(ParamArray parts As UnitWithExponent())
            Me.New(New SIMetricPrefix(0), parts)
        End Sub

        Public Sub New(prefix As SIMetricPrefix, ParamArray parts As UnitWithExponent())
            ' The base gets Nothing for name and symbol because the Symbol and Name overrides
            ' below return the composed fields instead.
            MyBase.New(Nothing, Nothing)
            _prefix = prefix
            _parts = parts.ToList()
            ' For example, prefix symbol "m" with parts A and s, both to the power 1, gives
            ' "mA·s".
            _symbol = prefix.PrefixSymbol & ComposeSymbol(Function(p) p.Unit.Symbol)
            ' The prefix name is joined with no space; for parts named Gray, Metre (exponent 2)
            ' and Second (exponent -1) the result is "Gray Square Metre per Second".
            _name = prefix.PrefixName & ComposeName()
        End Sub

        ''' <summary>
        ''' A unit with its own name and symbol; the parts only tell what it is made of.
        ''' </summary>
        Public Sub New(name As String, symbol As String, ParamArray parts As UnitWithExponent())
            MyBase.New(name, symbol)
            _prefix = New SIMetricPrefix(0)
            _parts = parts.ToList()
            _symbol = symbol
            _name = name
        End Sub

        Public ReadOnly Property Prefix As SIMetricPrefix
            Get
                Return _prefix
            End Get
        End Property

        Public ReadOnly Property Parts As ReadOnlyCollection(Of UnitWithExponent)
            Get
                Return _parts.AsReadOnly()
            End Get
        End Property

        Public Overrides ReadOnly Property Symbol As String
            Get
                Return _symbol
            End Get
        End Property

        Public Overrides ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        ''' <summary>
        ''' Computed on each read as the prefix factor times each part factor raised to its
        ''' exponent; for example, 0.001 times 60^-1 gives about 1.67e-5.
        ''' </summary>
        Public Overrides ReadOnly Property Factor As Double
            Get
                Dim result = _prefix.Factor
                For Each part In _parts
                    result *= Math.Pow(part.Unit.Factor, part.Exponent)
                Next
                Return result
            End Get
        End Property

        Public Overrides ReadOnly Property CoherentSymbol As String
            Get
                ' A unit without parts, such as a named one built with none, falls back to its own
                ' symbol.
                If _parts.Count = 0 Then Return Symbol
                ' The prefix symbol is not included; only the parts' coherent symbols are joined.
                Return ComposeSymbol(Function(p) p.Unit.CoherentSymbol)
            End Get
        End Property

        Public Overrides Function Convert(value As Double, conversion As ConversionUnit) As Double
            ' Only a match on the whole unit applies the full conversion, offset included.
            If Equals(conversion.OriginalUnit) Then Return conversion.ConvertFromOriginal(value)
            For Each part In _parts
                If part.Unit.IsConvertedBy(conversion) Then
                    ' Converting 1.0 without offset gives the part's scale ratio, which is raised
                    ' to the exponent, so offsets never apply inside a compound; a ratio of 2 with
                    ' exponent -1 multiplies by 0.5.
                    value *= Math.Pow(part.Unit.Convert(1.0, conversion.WithoutOffset()), part.Exponent)
                End If
            Next
            Return value
        End Function

        Public Overrides Function ConvertSymbol(conversion As ConversionUnit) As String
            If Equals(conversion.OriginalUnit) Then Return conversion.Symbol
            If Not IsConvertedBy(conversion) Then Return Symbol
            ' For a named unit this replaces its own symbol with one composed from the converted
            ' parts.
            Return _prefix.PrefixSymbol & ComposeSymbol(Function(p) p.Unit.ConvertSymbol(conversion))
        End Function

        Public Overrides Function IsConvertedBy(conversion As ConversionUnit) As Boolean
            ' Checks this unit first, then each part recursively.
            Return Equals(conversion.OriginalUnit) OrElse _parts.Any(Function(p) p.Unit.IsConvertedBy(conversion))
        End Function

        ''' <summary>
        ''' Parts with positive exponents joined by "·", then "/" and the others: Gy·m²/s,
        ''' Gy/(mA·s), 1/s.
        ''' </summary>
        Private Function ComposeSymbol(symbolOf As Func(Of UnitWithExponent, String)) As String
            ' Parts with exponent 0 fall in neither list and drop out of the symbol.
            Dim numerator = _parts.Where(Function(p) p.Exponent > 0).Select(Function(p) PartSymbol(symbolOf(p), p.Exponent)).ToList()
            Dim denominator = _parts.Where(Function(p) p.Exponent < 0).Select(Function(p) PartSymbol(symbolOf(p), -p.Exponent)).ToList()
            Dim result = String.Join("·", numerator)
            If denominator.Count > 0 Then
                ' With no numerator the result starts with "1", as in "1/s"; with no parts, or
                ' only exponent-0 parts, the result is the empty string.
                If result.Length = 0 Then result = "1"
                Dim below = String.Join("·", denominator)
                ' For the parts Gy, mA^-1 and s^-1 the denominator "mA·s" holds "·" and is
                ' wrapped, giving "Gy/(mA·s)".
                result &= "/" & If(below.Contains("·"), "(" & below & ")", below)
            End If
            Return result
        End Function

        Private Shared Function PartSymbol(symbol As String, exponent As Integer) As String
            ' A symbol holding "/" is always wrapped; one holding "·" is wrapped only when raised,
            ' so it reads (m·s)² and not m·s².
            If symbol.Contains("/") OrElse (exponent <> 1 AndAlso symbol.Contains("·")) Then symbol = "(" & symbol & ")"
            Select Case exponent
                Case 1
                    Return symbol
                Case 2
                    Return symbol & "²"
                Case 3
                    Return symbol & "³"
                Case Else
                    ' Only positive exponents arrive here, so this covers 4 and up, e.g. "m^4".
                    Return symbol & "^" & exponent
            End Select
        End Function

        Private Function ComposeName() As String
            Dim numerator = _parts.Where(Function(p) p.Exponent > 0).Select(Function(p) PartName(p.Unit.Name, p.Exponent))
            ' Each denominator part gets its own "per".
            Dim denominator = _parts.Where(Function(p) p.Exponent < 0).Select(Function(p) "per " & PartName(p.Unit.Name, -p.Exponent))
            Return String.Join(" ", numerator.Concat(denominator))
        End Function

        Private Shared Function PartName(name As String, exponent As Integer) As String
            Select Case exponent
                Case 1
                    Return name
                Case 2
                    Return "Square " & name
                Case 3
                    Return "Cubic " & name
                Case Else
                    Return name & "^" & exponent
            End Select
        End Function

    End Class

End Namespace
