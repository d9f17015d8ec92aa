' Lazily creates and caches shared units for charge, dose per charge, luminance and pressure,
' mostly built from standard units with exponents. Each property checks its Shared field for
' Nothing, builds the unit on first access and afterwards returns that same instance. Composite
' units read other properties here, such as AmpereSecond and SquareMeter, so those are built first
' when still Nothing.
Imports Obdedex.MeasurementFramework.Units

Public NotInheritable Class UnitDefinitions
    ''' <summary>
    ''' Backing fields start as Nothing and are filled on first access of the matching property;
    ''' nothing here resets them.
    ''' </summary>
    Private Shared _ampereSecond As AtomUnit
    Private Shared _volt As AtomUnit
    Private Shared _grayPerAs As AtomUnit
    Private Shared _candelaPerSquareMeter As AtomUnit
    Private Shared _candelaPerSquareMeterPerSecond As AtomUnit
    Private Shared _candelaPerSecond As AtomUnit
    Private Shared _hectoPascal As AtomUnit
    Private Shared _grayPerMilliAs As AtomUnit
    Private Shared _squareMeter As AtomUnit

    Public Shared ReadOnly Property AmpereSecond() As AtomUnit
        Get
            If _ampereSecond Is Nothing Then
                ' Product of ampere and second, each taken with ToUnitWithExponent and no
                ' argument; unlike Volt, no name or symbol is passed.
                _ampereSecond = _
                    New Unit( _
                        New UnitWithExponent() { _
                                  StandardUnits.Ampere.ToUnitWithExponent, _
                                  StandardUnits.Second.ToUnitWithExponent _
                         } _
                    )
            End If
            Return _ampereSecond
        End Get
    End Property

    Public Shared ReadOnly Property Volt() As AtomUnit
        Get
            If _volt Is Nothing Then
                ' Volt is a named unit with symbol V and an empty exponent list, not derived from
                ' standard units.
                _volt = New Unit("Volt", "V", New UnitWithExponent() {})
            End If
            Return _volt
        End Get
    End Property

    Public Shared ReadOnly Property GrayPerAs() As AtomUnit
        Get
            If _grayPerAs Is Nothing Then
                ' Gray divided by ampere-second: AmpereSecond is raised to -1, and reading it here
                ' builds it first if needed.
                _grayPerAs = _
                    New Unit( _
                        New UnitWithExponent() { _
                                  StandardUnits.Gray.ToUnitWithExponent, _
                                  AmpereSecond.ToUnitWithExponent(-1) _
                         } _
                    )
            End If
            Return _grayPerAs
        End Get
    End Property

    Public Shared ReadOnly Property GrayPerMilliAs() As AtomUnit
        Get
            If _grayPerMilliAs Is Nothing Then
                ' A helper does the construction because it needs an intermediate milli-prefixed
                ' unit.
                InitGrayPerMilliAs()
            End If
            Return _grayPerMilliAs
        End Get
    End Property

    Public Shared ReadOnly Property CandelaPerSquareMeter() As AtomUnit
        Get
            If _candelaPerSquareMeter Is Nothing Then
                ' SquareMeter raised to -1 gives candela per square metre; SquareMeter is itself
                ' meter squared.
                _candelaPerSquareMeter = _
                    New Unit( _
                        New UnitWithExponent() { _
                                  StandardUnits.Candela.ToUnitWithExponent, _
                                  SquareMeter.ToUnitWithExponent(-1) _
                         } _
                    )
            End If
            Return _candelaPerSquareMeter
        End Get
    End Property

    Public Shared ReadOnly Property CandelaPerSquareMeterPerSecond() As AtomUnit
        Get
            If _candelaPerSquareMeterPerSecond Is Nothing Then
                ' Three factors: candela, square metre to -1 and second to -1.
                _candelaPerSquareMeterPerSecond = _
                    New Unit( _
                        New UnitWithExponent() { _
                                  StandardUnits.Candela.ToUnitWithExponent, _
                                  SquareMeter.ToUnitWithExponent(-1), _
                                  StandardUnits.Second.ToUnitWithExponent(-1) _
                         } _
                    )
            End If
            Return _candelaPerSquareMeterPerSecond
        End Get
    End Property

    Public Shared ReadOnly Property CandelaPerSecond() As AtomUnit
        Get
            If _candelaPerSecond Is Nothing Then
                ' Candela times second to the -1.
                _candelaPerSecond = _
                    New Unit( _
                        New UnitWithExponent() { _
                                  StandardUnits.Candela.ToUnitWithExponent, _
                                  StandardUnits.Second.ToUnitWithExponent(-1) _
                         } _
                    )
            End If

            Return _candelaPerSecond
        End Get
    End Property

    Public Shared ReadOnly Property HectoPascal() As AtomUnit
        Get
            If _hectoPascal Is Nothing Then
                ' Plain AtomUnit with name and symbol both "hPa", not derived from pascal or a
                ' prefix.
                _hectoPascal = New AtomUnit("hPa", "hPa")
            End If

            Return _hectoPascal
        End Get
    End Property

    Public Shared ReadOnly Property SquareMeter() As AtomUnit
        Get
            If _squareMeter Is Nothing Then
                ' Meter raised to the power 2, shared by both candela-per-area units.
                _squareMeter = New Unit(New UnitWithExponent() {StandardUnits.Meter.ToUnitWithExponent(2)})
            End If
            Return _squareMeter
        End Get
    End Property

    ''' <summary>
    ''' Called only from GrayPerMilliAs when the field is Nothing; it sets the field directly
    ''' instead of returning a value.
    ''' </summary>
    Private Shared Sub InitGrayPerMilliAs()
        ' Milli prefix on ampere-second, so 1 gray per milli-ampere-second equals 1000 gray per
        ' ampere-second.
        Dim MilliAs As Unit = _
            New Unit((New SIMetricPrefix(MetricPrefix.milli)), _
                     New UnitWithExponent() { _
                         AmpereSecond.ToUnitWithExponent _
                     })

        ' Gray times the milli-ampere-second unit to -1.
        _grayPerMilliAs = _
                    New Unit( _
                        New UnitWithExponent() { _
                                  StandardUnits.Gray.ToUnitWithExponent, _
                                  MilliAs.ToUnitWithExponent(-1) _
                         } _
                    )
    End Sub


End Class
