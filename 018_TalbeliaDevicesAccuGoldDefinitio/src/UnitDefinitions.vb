' Supplies units this device family needs beyond StandardUnits: charge, dose per charge,
' luminance, pressure, area, dose-area and dose-length units and their rates. Each unit is built
' on first read of its property and cached in a shared field. Composite units fetch their parts
' through the same properties, so reading GrayPerAs also creates AmpereSecond. Composites are
' assembled from UnitWithExponent arrays, while ConversionUnit entries scale a base unit by a
' fixed factor with zero offset.
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Units
Imports Unit = Obdedex.MeasurementFramework.Units.Unit

Public NotInheritable Class UnitDefinitions

    ''' <summary>
    ''' Each backing field stays Nothing until its property first runs, and nothing in the class
    ''' resets it.
    ''' </summary>
    Private Shared _ampereSecond As AtomUnit
    Private Shared _volt As AtomUnit
    Private Shared _grayPerAs As AtomUnit
    Private Shared _candelaPerSquareMeter As AtomUnit
    Private Shared _hectoPascal As AtomUnit
    Private Shared _kiloPascal As ConversionUnit
    Private Shared _grayPerMilliAs As AtomUnit
    Private Shared _squareMeter As AtomUnit
    Private Shared _squareCentimeter As ConversionUnit
    Private Shared _graySquareMeter As AtomUnit
    Private Shared _graySquareMeterPerSecond As AtomUnit
    Private Shared _graySquareMeterPermAs As AtomUnit
    Private Shared _dlpMeter As AtomUnit
    Private Shared _centimeter As AtomUnit
    Private Shared _voltSecond As AtomUnit
    Private Shared _grayMeter As AtomUnit
    Private Shared _grayMeterPerSecond As AtomUnit
    Private Shared _grayMeterPermAs As AtomUnit
    Private Shared _grayCentimeter As ConversionUnit

#Region "Derived systematic units"


    Public Shared ReadOnly Property AmpereSecond As AtomUnit
        Get
            If _ampereSecond Is Nothing Then
                ' Ampere and second, each to the first power, give A·s; the per-charge units below
                ' use it as their denominator.
                _ampereSecond = New Unit(
                    New UnitWithExponent() _
                        {
                            StandardUnits.Ampere.ToUnitWithExponent,
                            StandardUnits.Second.ToUnitWithExponent
                        }
                    )
            End If
            Return _ampereSecond
        End Get
    End Property


    Public Shared ReadOnly Property Volt As AtomUnit
        Get
            If _volt Is Nothing Then
                ' A named unit with an empty component array, so it is not expressed through other
                ' units. VoltSecond below uses StandardUnits.Volt, not this property.
                _volt = New Unit(
                    "Volt",
                    "V",
                    New UnitWithExponent() {}
                    )
            End If
            Return _volt
        End Get
    End Property

    Public Shared ReadOnly Property GrayPerAs As AtomUnit
        Get
            If _grayPerAs Is Nothing Then
                ' Gray times A·s to the power -1, giving Gy/(A·s). The first read here also builds
                ' AmpereSecond.
                _grayPerAs = New Unit(
                    New UnitWithExponent() _
                        {
                            StandardUnits.Gray.ToUnitWithExponent,
                            AmpereSecond.ToUnitWithExponent(-1)
                        }
                    )
            End If
            Return _grayPerAs
        End Get
    End Property

    Public Shared ReadOnly Property GrayPerMilliAs As AtomUnit
        Get
            If _grayPerMilliAs Is Nothing Then
                ' Built in InitGrayPerMilliAs, which puts a milli prefix on AmpereSecond before
                ' inverting it.
                InitGrayPerMilliAs()
            End If
            Return _grayPerMilliAs
        End Get
    End Property

    Public Shared ReadOnly Property CandelaPerSquareMeter As AtomUnit
        Get
            If _candelaPerSquareMeter Is Nothing Then
                InitializeCandelaPerSquareMeter()
            End If
            Return _candelaPerSquareMeter
        End Get
    End Property

    Private Shared Sub InitializeCandelaPerSquareMeter()
        ' m² is built locally from StandardUnits.Meter squared. It is separate from the
        ' SquareMeter atom that the dose-area units use.
        Dim meterSquared As Unit =
                New Unit(
                   New UnitWithExponent() _
                       {
                            StandardUnits.Meter.ToUnitWithExponent(2)
                       }
                   )
        ' Candela times that squared meter raised to -1, giving cd/m².
        _candelaPerSquareMeter = New Unit(
                     New UnitWithExponent() _
                         {
                             StandardUnits.Candela.ToUnitWithExponent,
                             meterSquared.ToUnitWithExponent(-1)
                         }
                 )
    End Sub


    Public Shared ReadOnly Property HectoPascal As AtomUnit
        Get
            If _hectoPascal Is Nothing Then
                ' A stand-alone atom whose name and symbol are both hPa. It is not derived from a
                ' pascal unit, and KiloPascal is the only conversion this class defines for it.
                _hectoPascal = New AtomUnit(
                    "hPa",
                    "hPa"
                    )
            End If
            Return _hectoPascal

        End Get
    End Property

    Public Shared ReadOnly Property KiloPascal As ConversionUnit
        Get
            If _kiloPascal Is Nothing Then
                ' Factor 0.1 with zero offset relative to HectoPascal, read the same way as
                ' GrayCentimeter's factor 100: 25 hPa corresponds to 2.5 kPa. SIMetricPrefix(0)
                ' adds no further prefix.
                _kiloPascal = New ConversionUnit(
                    "kPa",
                    "kPa",
                    0.1,
                    0.0,
                    New SIMetricPrefix(0),
                    HectoPascal
                    )
            End If
            Return _kiloPascal
        End Get
    End Property

#End Region

#Region "Dose width units"

    Public Shared ReadOnly Property SquareMeter As AtomUnit
        Get
            If _squareMeter Is Nothing Then
                ' An atom of its own, not built from StandardUnits.Meter. The dose-area units
                ' below use this atom as their area part.
                _squareMeter = New AtomUnit(
                    "Square Meter",
                    "m²"
                    )
            End If
            Return _squareMeter
        End Get
    End Property

    Public Shared ReadOnly Property SquareCentimeter As ConversionUnit
        Get
            If _squareCentimeter Is Nothing Then
                ' Factor 10000 relative to SquareMeter, since 1 m² is 10000 cm²; for example,
                ' 0.0025 m² corresponds to 25 cm².
                _squareCentimeter = New ConversionUnit(
                    "Square Centimeter",
                    "cm²",
                    10000,
                    0.0,
                    New SIMetricPrefix(0),
                    SquareMeter
                    )
            End If
            Return _squareCentimeter
        End Get
    End Property

    Public Shared ReadOnly Property GraySquareMeter As AtomUnit
        Get
            If _graySquareMeter Is Nothing Then
                ' Gray times the SquareMeter atom gives the dose-area unit; reading it builds
                ' SquareMeter if needed.
                _graySquareMeter = New Unit(
                    New UnitWithExponent() _
                        {
                            StandardUnits.Gray.ToUnitWithExponent,
                            SquareMeter.ToUnitWithExponent
                        }
                    )
            End If
            Return _graySquareMeter
        End Get
    End Property

    Public Shared ReadOnly Property GraySquareMeterPerSecond As AtomUnit
        Get
            If _graySquareMeterPerSecond Is Nothing Then
                ' Lists the Gy and m² parts flat with second to the power -1, rather than building
                ' on GraySquareMeter.
                _graySquareMeterPerSecond = New Unit(
                    New UnitWithExponent() _
                        {
                            StandardUnits.Gray.ToUnitWithExponent,
                            SquareMeter.ToUnitWithExponent,
                            StandardUnits.Second.ToUnitWithExponent(-1)
                        }
                    )
            End If
            Return _graySquareMeterPerSecond
        End Get
    End Property

    Public Shared ReadOnly Property GraySquareMeterPermAs As AtomUnit
        Get
            If _graySquareMeterPermAs Is Nothing Then
                ' Gy·m² over mAs. The milli-ampere-second is built inline with prefix -3 on
                ' AmpereSecond and raised to -1, the same construction InitGrayPerMilliAs uses
                ' through a local.
                _graySquareMeterPermAs = New Unit(
                    New UnitWithExponent() _
                    {
                        GraySquareMeter.ToUnitWithExponent,
                        New Unit(New SIMetricPrefix(-3),
                            {AmpereSecond.ToUnitWithExponent}).ToUnitWithExponent(-1)
                    }
                )
            End If
            Return _graySquareMeterPermAs
        End Get
    End Property

#End Region

#Region "DLP reading units"

    Public Shared ReadOnly Property DLPMeter As AtomUnit
        Get
            If _dlpMeter Is Nothing Then
                ' Appends ChrW(&H200E), the invisible Unicode left-to-right mark. The symbol
                ' displays as m but is a different string from a plain m symbol, so DLP readings
                ' get a meter unit of their own.
                _dlpMeter = New AtomUnit(
                    "DLP Meter",
                    "m" & ChrW(&H200E)
                    )
            End If
            Return _dlpMeter
        End Get
    End Property

    Public Shared ReadOnly Property Centimeter As AtomUnit
        Get
            If _centimeter Is Nothing Then
                ' A ConversionUnit stored and returned as AtomUnit, with factor 100 relative to
                ' DLPMeter: 0.35 DLP meter corresponds to 35 cm. Its base is the DLP meter, not a
                ' general meter.
                _centimeter = New ConversionUnit(
                    "Centimeter",
                    "cm",
                    100,
                    0.0,
                    New SIMetricPrefix(0),
                    DLPMeter
                    )
            End If
            Return _centimeter
        End Get
    End Property


    Public Shared ReadOnly Property VoltSecond As AtomUnit
        Get
            If _voltSecond Is Nothing Then
                ' Built from StandardUnits.Volt times second, not from the Volt property of this
                ' class.
                _voltSecond = New Unit(
                    New UnitWithExponent() _
                        {
                            StandardUnits.Volt.ToUnitWithExponent,
                            StandardUnits.Second.ToUnitWithExponent()
                        }
                    )
            End If
            Return _voltSecond
        End Get
    End Property


    Public Shared ReadOnly Property GrayMeter As AtomUnit
        Get
            If _grayMeter Is Nothing Then
                ' Gray times DLPMeter gives the dose-length unit that GrayCentimeter and the rate
                ' units build on.
                _grayMeter = New Unit(
                    New UnitWithExponent() _
                        {
                            StandardUnits.Gray.ToUnitWithExponent,
                            DLPMeter.ToUnitWithExponent
                        }
                    )
            End If
            Return _grayMeter
        End Get
    End Property

    Public Shared ReadOnly Property GrayMeterPerSecond As AtomUnit
        Get
            If _grayMeterPerSecond Is Nothing Then
                ' Lists Gy, DLPMeter and second^-1 flat, mirroring GraySquareMeterPerSecond.
                _grayMeterPerSecond = New Unit(
                    New UnitWithExponent() _
                        {
                            StandardUnits.Gray.ToUnitWithExponent,
                            DLPMeter.ToUnitWithExponent,
                            StandardUnits.Second.ToUnitWithExponent(-1)
                        }
                    )
            End If
            Return _grayMeterPerSecond
        End Get
    End Property

    Public Shared ReadOnly Property GrayMeterPermAs As AtomUnit
        Get
            If _grayMeterPermAs Is Nothing Then
                ' Gy·m from GrayMeter over an inline mAs, built as in GraySquareMeterPermAs.
                _grayMeterPermAs = New Unit(
                    New UnitWithExponent() _
                    {
                        GrayMeter.ToUnitWithExponent,
                        New Unit(New SIMetricPrefix(-3),
                            {AmpereSecond.ToUnitWithExponent}).ToUnitWithExponent(-1)
                    }
                )
            End If
            Return _grayMeterPermAs
        End Get
    End Property

    ''' <summary>
    ''' Dose-length unit Gy·cm: factor 100 relative to GrayMeter, so 1.5 Gy·m corresponds to 150 Gy·cm.
    ''' </summary>
    Public Shared ReadOnly Property GrayCentimeter As ConversionUnit
        Get
            ' The base is GrayMeter, so the first read here also builds GrayMeter and, through it,
            ' DLPMeter.
            If _grayCentimeter Is Nothing Then
                _grayCentimeter = New ConversionUnit(
                    "Gray Centimeter",
                    "Gy·cm",
                    100,
                    0.0,
                    New SIMetricPrefix(0),
                    GrayMeter
                    )
            End If
            Return _grayCentimeter
        End Get
    End Property

#End Region

    Private Shared Sub InitGrayPerMilliAs()
        ' A milli prefix on A·s, then Gray times that unit to the power -1, giving Gy/mAs. The
        ' field is assigned here directly, so GrayPerMilliAs only checks for Nothing and
        ' delegates.
        Dim MilliAs As New Unit(New SIMetricPrefix(-3), New UnitWithExponent() {AmpereSecond.ToUnitWithExponent})
        _grayPerMilliAs = New Unit(
            New UnitWithExponent() _
                {
                    StandardUnits.Gray.ToUnitWithExponent,
                    MilliAs.ToUnitWithExponent(-1)
                }
            )
    End Sub

    ''' <summary>
    ''' Private constructor, so the class is used only through its shared members.
    ''' </summary>
    Private Sub New()
    End Sub

End Class
