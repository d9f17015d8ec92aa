Namespace Units

    ''' <summary>
    ''' One part of a composed unit: a unit raised to a whole power (s^-1 in Gy/s).
    ''' </summary>
    <DataContract(Namespace:="http://ns.obdedex.de/MMF/")>
    Public Class UnitWithExponent

        Public Sub New(unit As AtomUnit, Optional exponent As Integer = 1)
            _unit = unit
            _exponent = exponent
        End Sub

        <DataMember(Name:="Unit")>
        Private _unit As AtomUnit

        Public ReadOnly Property Unit As AtomUnit
            Get
                Return _unit
            End Get
        End Property
        <DataMember(Name:="Exponent")>
        Private _exponent As Integer

        Public ReadOnly Property Exponent As Integer
            Get
                Return _exponent
            End Get
        End Property

    End Class

End Namespace
