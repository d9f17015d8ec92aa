Namespace Units

    ''' <summary>
    ''' A prefix that scales a unit by a factor: the SI prefixes by their power of ten, or a named
    ''' factor such as the minute for a time base.
    ''' </summary>
    <DataContract(Namespace:="http://ns.obdedex.de/MMF/")>
    Public Class SIMetricPrefix
        Inherits Prefix

        ''' <summary>
        ''' Symbol and name for each SI power of ten from -24 to 24; the constructor that takes an
        ''' exponent looks them up here.
        ''' </summary>
        Private Shared ReadOnly _siPrefixes As New Dictionary(Of Integer, String()) From {
            {-24, {"y", "yocto"}}, {-21, {"z", "zepto"}}, {-18, {"a", "atto"}}, {-15, {"f", "femto"}},
            {-12, {"p", "pico"}}, {-9, {"n", "nano"}}, {-6, {"µ", "micro"}}, {-3, {"m", "milli"}},
            {-2, {"c", "centi"}}, {-1, {"d", "deci"}}, {0, {"", ""}}, {1, {"da", "deca"}},
            {2, {"h", "hecto"}}, {3, {"k", "kilo"}}, {6, {"M", "mega"}}, {9, {"G", "giga"}},
            {12, {"T", "tera"}}, {15, {"P", "peta"}}, {18, {"E", "exa"}}, {21, {"Z", "zetta"}},
            {24, {"Y", "yotta"}}}

        Public Sub New(prefix As MetricPrefix)
            ' The enum values are powers of ten, so Milli and kMilli give the same prefix
            ' (exponent -3), and None and One both give exponent 0.
            Me.New(CInt(prefix))
        End Sub

        ''' <summary>
        ''' The prefix for 10^exponent.
        ''' </summary>
        Public Sub New(exponent As Integer)
            _exponent = exponent
            ' The factor is 10^exponent: -3 gives 0.001 and 3 gives 1000.
            _factor = Math.Pow(10, exponent)
            Dim names As String() = Nothing
            If _siPrefixes.TryGetValue(exponent, names) Then
                _prefixSymbol = names(0)
                _prefixName = names(1)
            Else
                ' An exponent with no SI prefix, such as 4, gets "E4" as both its symbol and its
                ' name.
                _prefixSymbol = "E" & exponent
                _prefixName = "E" & exponent
            End If
        End Sub

        ''' <summary>
        ''' A named factor that is no power of ten (e.g. "min", "Minute", 60).
        ''' </summary>
        Friend Sub New(symbol As String, name As String, factor As Double)
            _prefixSymbol = symbol
            _prefixName = name
            _factor = factor
            ' The exponent is the floor of log10 of the factor, the power of ten the factor lies
            ' in: 60 gives 1 and 3600 gives 3.
            _exponent = CInt(Math.Floor(Math.Log10(factor)))
        End Sub

        ''' <summary>
        ''' The DataMember names fix how each field is named when a prefix is serialized with its
        ''' unit.
        ''' </summary>
        <DataMember(Name:="Exponent")>
        Private _exponent As Integer

        Public ReadOnly Property Exponent As Integer
            Get
                Return _exponent
            End Get
        End Property
        <DataMember(Name:="Factor")>
        Private _factor As Double

        Public ReadOnly Property Factor As Double
            Get
                Return _factor
            End Get
        End Property
        <DataMember(Name:="PrefixSymbol")>
        Private _prefixSymbol As String

        Public ReadOnly Property PrefixSymbol As String
            Get
                Return _prefixSymbol
            End Get
        End Property
        <DataMember(Name:="PrefixName")>
        Private _prefixName As String

        Public ReadOnly Property PrefixName As String
            Get
                Return _prefixName
            End Get
        End Property

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other = TryCast(obj, SIMetricPrefix)
            ' Equal prefixes have the same factor and symbol, and the name is not compared, so two
            ' prefixes with factor 60 and symbol "min" are equal whatever their names.
            Return other IsNot Nothing AndAlso other.Factor = Factor AndAlso other.PrefixSymbol = PrefixSymbol
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' The hash uses the same two members that Equals compares, so equal prefixes hash
            ' alike.
            Return Factor.GetHashCode() Xor PrefixSymbol.GetHashCode()
        End Function

        Public Overrides Function ToString() As String
            ' Shows the symbol, for example "k" for exponent 3 or "min" for the minute prefix.
            Return PrefixSymbol
        End Function

    End Class

End Namespace
