Imports Obdedex.MeasurementFramework.Units

Namespace Values

    ''' <summary>
    ''' The result value of a measurement item. Data reads it untyped; the typed classes show it
    ''' with its own type.
    ''' </summary>
    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public MustInherit Class ValueBase

        Friend Const ContractNamespace As String = "http://ns.obdedex.de/MMF/"

        Public ReadOnly Property Data As Object
            Get
                Return GetData()
            End Get
        End Property

        ''' <summary>
        ''' Sets the value from any object its type converts from.
        ''' </summary>
        Public Sub SetData(data As Object)
            SetDataObject(data)
        End Sub

        Protected MustOverride Function GetData() As Object

        Protected MustOverride Sub SetDataObject(data As Object)

        ''' <summary>
        ''' Whether the other value is of the same class and holds equal data (and unit, where
        ''' there is one).
        ''' </summary>
        Public Overridable Function IsEqual(other As ValueBase) As Boolean
            Return other IsNot Nothing AndAlso other.GetType() Is Me.GetType() AndAlso Object.Equals(Data, other.Data)
        End Function

        Public Overrides Function ToString() As String
            Return If(Data Is Nothing, String.Empty, Data.ToString())
        End Function

    End Class

    ''' <summary>
    ''' A value of one type.
    ''' </summary>
    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public MustInherit Class ValueBase(Of T)
        Inherits ValueBase

        <DataMember(Name:="Data")>
        Private _data As T

        Protected Sub New()
        End Sub

        Protected Sub New(data As T)
            _data = data
        End Sub

        Public Shadows ReadOnly Property Data As T
            Get
                Return _data
            End Get
        End Property

        Public Overridable Overloads Sub SetData(data As T)
            _data = data
        End Sub

        ''' <summary>
        ''' The boxed data that Data returns: one object while the value holds the same data, so
        ''' callers that compare Data by reference (Is) find the value they hold.
        ''' </summary>
        Private _boxedData As Object

        Protected Overrides Function GetData() As Object
            If Not Object.Equals(_boxedData, _data) Then _boxedData = _data
            Return _boxedData
        End Function

        Protected Overrides Sub SetDataObject(data As Object)
            If data Is Nothing OrElse TypeOf data Is T Then
                SetData(DirectCast(data, T))
            Else
                SetData(DirectCast(Convert.ChangeType(data, GetType(T), Globalization.CultureInfo.InvariantCulture), T))
            End If
        End Sub

    End Class

    ''' <summary>
    ''' A value that carries a unit.
    ''' </summary>
    Public Interface IHaveAUnit
        ReadOnly Property Unit As AtomUnit
    End Interface

    ''' <summary>
    ''' Significant digits callers name.
    ''' </summary>
    Public Enum SignificantDigits
        Four = 4
        Five = 5
    End Enum

    ''' <summary>
    ''' A value with a unit and the number of significant digits it is shown with.
    ''' </summary>
    <DataContract(Namespace:=ValueBase.ContractNamespace)>
    Public MustInherit Class ValueWithPrecisionAndUnit(Of T)
        Inherits ValueBase(Of T)
        Implements IHaveAUnit

        <DataMember(Name:="SignificantDigits")>
        Private _significantDigits As Integer
        <DataMember(Name:="Unit")>
        Private _unit As AtomUnit

        Protected Sub New(significantDigits As Integer, unit As AtomUnit)
            _significantDigits = significantDigits
            _unit = unit
        End Sub

        Protected Sub New(data As T, significantDigits As Integer, unit As AtomUnit)
            MyBase.New(data)
            _significantDigits = significantDigits
            _unit = unit
        End Sub

        Public ReadOnly Property SignificantDigits As Integer
            Get
                Return _significantDigits
            End Get
        End Property

        Public ReadOnly Property Unit As AtomUnit Implements IHaveAUnit.Unit
            Get
                Return _unit
            End Get
        End Property

        Public Overrides Function IsEqual(other As ValueBase) As Boolean
            Return MyBase.IsEqual(other) AndAlso Object.Equals(Unit, DirectCast(other, ValueWithPrecisionAndUnit(Of T)).Unit)
        End Function

    End Class

End Namespace
