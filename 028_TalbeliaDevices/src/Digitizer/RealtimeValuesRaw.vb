Namespace Digitizer
    ''' <summary>
    ''' Immutable snapshot of one realtime value array, mapped by fixed index positions.
    ''' </summary>
    Public Class RealtimeValuesRaw
        Implements IRealtimeValues

        ''' <summary>
        ''' Every backing field is ReadOnly and assigned only in the constructor, so an instance
        ''' cannot change once built; the summary's immutability rests on this.
        ''' </summary>
        Private ReadOnly _Duration As Double
        Public ReadOnly Property Duration As Double Implements IRealtimeValues.Duration
            Get
                ' Getters only return stored values, and nothing is recomputed on read.
                Return _Duration
            End Get
        End Property

        ''' <summary>
        ''' This is declared second among the properties but read from index 3 of the source array,
        ''' after the two DAP values.
        ''' </summary>
        Private ReadOnly _DoseDiodeDose As Double
        Public ReadOnly Property DoseDiodeDose As Double Implements IRealtimeValues.DoseDiodeDose
            Get
                Return _DoseDiodeDose
            End Get
        End Property

        Private ReadOnly _DoseDiodeRate As Double
        Public ReadOnly Property DoseDiodeRate As Double Implements IRealtimeValues.DoseDiodeRate
            Get
                Return _DoseDiodeRate
            End Get
        End Property

        ''' <summary>
        ''' This is filled from index 1, the first value after Duration, together with
        ''' DAPCheckPlusRate from index 2.
        ''' </summary>
        Private ReadOnly _DAPCheckPlusDap As Double
        Public ReadOnly Property DAPCheckPlusDap As Double Implements IRealtimeValues.DAPCheckPlusDap
            Get
                Return _DAPCheckPlusDap
            End Get
        End Property

        Private ReadOnly _DAPCheckPlusRate As Double
        Public ReadOnly Property DAPCheckPlusRate As Double Implements IRealtimeValues.DAPCheckPlusRate
            Get
                Return _DAPCheckPlusRate
            End Get
        End Property

        ''' <summary>
        ''' Ion chamber dose and rate come from indices 5 and 6, directly after the dose diode pair
        ''' at 3 and 4.
        ''' </summary>
        Private ReadOnly _IonChamberDose As Double
        Public ReadOnly Property IonChamberDose As Double Implements IRealtimeValues.IonChamberDose
            Get
                Return _IonChamberDose
            End Get
        End Property

        Private ReadOnly _IonChamberRate As Double
        Public ReadOnly Property IonChamberRate As Double Implements IRealtimeValues.IonChamberRate
            Get
                Return _IonChamberRate
            End Get
        End Property

        ''' <summary>
        ''' The mA pair occupies indices 7 and 8.
        ''' </summary>
        Private ReadOnly _MaCurrent As Double
        Public ReadOnly Property MaCurrent As Double Implements IRealtimeValues.MaCurrent
            Get
                Return _MaCurrent
            End Get
        End Property

        Private ReadOnly _MaCurrentRate As Double
        Public ReadOnly Property MaCurrentRate As Double Implements IRealtimeValues.MaCurrentRate
            Get
                Return _MaCurrentRate
            End Get
        End Property

        ''' <summary>
        ''' KvAverage, Filtration and HVL take indices 9, 10 and 11 in that order.
        ''' </summary>
        Private ReadOnly _KvAverage As Double
        Public ReadOnly Property KvAverage As Double Implements IRealtimeValues.KvAverage
            Get
                Return _KvAverage
            End Get
        End Property
        Private ReadOnly _Filtration As Double
        Public ReadOnly Property Filtration As Double Implements IRealtimeValues.Filtration
            Get
                Return _Filtration
            End Get
        End Property
        Private ReadOnly _HVL As Double
        Public ReadOnly Property HVL As Double Implements IRealtimeValues.HVL
            Get
                Return _HVL
            End Get
        End Property

        ''' <summary>
        ''' The last stored pair comes from indices 12 and 13.
        ''' </summary>
        Private ReadOnly _AgmsDose As Double
        Public ReadOnly Property AgmsDose As Double Implements IRealtimeValues.AgmsDose
            Get
                Return _AgmsDose
            End Get
        End Property
        Private ReadOnly _AgmsRate As Double
        Public ReadOnly Property AgmsRate As Double Implements IRealtimeValues.AgmsRate
            Get
                Return _AgmsRate
            End Get
        End Property


        ''' <summary>
        ''' Private, so instances are only built through CopyFromArray.
        ''' </summary>
        Private Sub New(ByVal realtimeValues As Double())
            ' Arrays shorter than 15 are rejected before any index is read.
            If realtimeValues.Length < 15 Then
                ' The parameter name matches the argument, so callers of CopyFromArray see
                ' realtimeValues as the failing parameter; for example, a 14-element array stops
                ' here and no field is set.
                Throw New ArgumentOutOfRangeException("realtimeValues", "count is too small (below 15)")
            End If

            ' The index order is the device layout and differs from the property order: DAP values
            ' sit at 1 and 2, before the dose diode at 3 and 4.
            _Duration = realtimeValues(0)
            ' Values are copied straight from the array with no conversion or check on their
            ' range, so NaN or negative entries are stored as given.
            _DAPCheckPlusDap = realtimeValues(1)
            _DAPCheckPlusRate = realtimeValues(2)
            _DoseDiodeDose = realtimeValues(3)
            _DoseDiodeRate = realtimeValues(4)
            _IonChamberDose = realtimeValues(5)
            _IonChamberRate = realtimeValues(6)
            _MaCurrent = realtimeValues(7)
            _MaCurrentRate = realtimeValues(8)
            _KvAverage = realtimeValues(9)
            _Filtration = realtimeValues(10)
            _HVL = realtimeValues(11)
            _AgmsDose = realtimeValues(12)
            _AgmsRate = realtimeValues(13)

        End Sub

        ''' <summary>
        ''' This is the only way to obtain an instance from outside the class, and each call returns
        ''' a new object; the length rule is enforced later by the constructor, not here.
        ''' </summary>
        Public Shared Function CopyFromArray(ByVal realtimeValues() As Double) As RealtimeValuesRaw
            ' The clone decouples the instance from the caller's array; a Nothing array fails here
            ' before the length check.
            Dim realtimeValuesCopy = realtimeValues.Clone()

            ' Clone returns Object, so the cast back to Double() is needed.
            Dim values As Double() = DirectCast(realtimeValuesCopy, Double())

            ' A too-short array is still cloned first and then rejected by the constructor with
            ' ArgumentOutOfRangeException, so the copy is discarded.
            Return New RealtimeValuesRaw(values)
        End Function

    End Class
End Namespace
