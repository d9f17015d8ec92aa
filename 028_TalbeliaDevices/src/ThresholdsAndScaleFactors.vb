' Holds per-input trigger thresholds and scale factors for a digitizer in one 6×9 Double array,
' which can be pinned so its address stays fixed for native code. The private thresholdType enum
' selects the row and the DigitizerInput value selects the column, so each property is a typed
' view onto one row. The array is never replaced, so values written through the properties while
' pinned land in the same pinned memory. PinInMemory and UnPinInMemory are meant to be paired, and
' pinning twice throws.
Imports System.Collections.Generic

Public Class ThresholdsAndScaleFactors
    Implements IPinnable

    ''' <summary>
    ''' Only the sign is tested: -1 gives BlockAverage, while 0 or 1678 give FloatingAverage.
    ''' </summary>
    Private Function ConvertValueToTriggerThreshold(ByVal value As Double) As ThresholdsAndScaleFactors.TriggerThresholds
        If value < 0 Then
            Return TriggerThresholds.BlockAverage
        End If
        Return TriggerThresholds.FloatingAverage
    End Function

    Private _isPinned As Boolean = False
    Private _baseArrayHandle As System.Runtime.InteropServices.GCHandle

    ''' <summary> Marshals itself into the memory..No GC included, no ByRef Values exist.. I hope.
    ''' Provides an entry point for the memory that needs to be marshalled.</summary>
    ''' <remarks></remarks>
    Public Sub PinInMemory() Implements IPinnable.PinInMemory
        If _isPinned Then
            Throw New DigitizerPinnedMemoryException()
        Else
            ' A pinned GCHandle stops the garbage collector from moving _baseArray until Free is
            ' called on the handle.
            _baseArrayHandle = System.Runtime.InteropServices.GCHandle.Alloc(_baseArray, System.Runtime.InteropServices.GCHandleType.Pinned)
            _isPinned = True
        End If
    End Sub

    ''' <summary>Release the pinned memory. IMPORTANT: force that for all items in THRDs</summary>
    ''' <remarks></remarks>
    Public Sub UnPinInMemory() Implements IPinnable.UnPinInMemory
        ' The IsAllocated check makes unpinning an unpinned object harmless. The flag is reset
        ' either way, so PinInMemory can be called again afterwards.
        If _baseArrayHandle.IsAllocated Then
            _baseArrayHandle.Free()
        End If

        _isPinned = False
    End Sub

    Public Enum TriggerThresholds
        BlockAverage
        FloatingAverage
    End Enum

    Private Shared _inputs As IEnumerable(Of DigitizerInput)

    ''' <summary>
    ''' Collects every DigitizerInput value once for the type, so ClearTriggers and
    ''' MakeAllSensorsIrrelevant can loop over all inputs.
    ''' </summary>
    Shared Sub New()
        Dim newinputs = New List(Of DigitizerInput)

        newinputs.AddRange(DirectCast([Enum].GetValues(GetType(DigitizerInput)), IEnumerable(Of DigitizerInput)))

        _inputs = newinputs
    End Sub

    ''' <summary>
    ''' Bounds 5 and 8 give 6 rows, StopFraction through ScaleFactor, and 9 columns indexed by the
    ''' DigitizerInput value.
    ''' </summary>
    Private _baseArray(5, 8) As Double

    ''' <summary>
    ''' Returns the live array rather than a copy, so callers can read or write every cell directly,
    ''' including while it is pinned.
    ''' </summary>
    Public ReadOnly Property BaseArray() As Double(,)
        Get
            Return _baseArray
        End Get
    End Property

    ''' <summary>Clears all triggers by setting the StartThreshold to 2e7, and the StopThreshold to 0 </summary>
    ''' <remarks></remarks>
    Public Sub ClearTriggers()
        ' Also caps RelativeStopThreshold at 1, so 1.5 becomes 1 while 0.5 stays. A positive value
        ' stays positive, so a cleared input keeps its relevance.
        For Each input In _inputs
            StartThreshold(input) = 20000000
            StopThreshold(input) = 0

            If RelativeStopThreshold(input) > 1 Then
                RelativeStopThreshold(input) = 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Zero makes IsRelevant False for every input, because relevance requires a strictly positive
    ''' StopFraction.
    ''' </summary>
    Public Sub MakeAllSensorsIrrelevant()
        For Each input In _inputs
            RelativeStopThreshold(input) = 0
        Next
    End Sub

    Private Enum thresholdType
        StopFraction = 0
        UpperZero = 1
        LowerZero = 2
        StartThres = 3
        StopThres = 4
        ScaleFactor = 5
    End Enum

    ''' <summary>
    ''' Default property, so obj(input) returns whether that input's StopFraction is above zero.
    ''' </summary>
    Default Public ReadOnly Property IsRelevant(ByVal input As DigitizerInput) As Boolean
        Get
            Return _baseArray(thresholdType.StopFraction, input) > 0.0
        End Get
    End Property

    Public Property RelativeStopThreshold(ByVal input As DigitizerInput) As Double
        Get
            Return _baseArray(thresholdType.StopFraction, input)
        End Get
        Set(ByVal value As Double)
            _baseArray(thresholdType.StopFraction, input) = value

        End Set
    End Property

    Public Property UpperZeroLimitOfBlockAverage(ByVal input As DigitizerInput) As Double
        Get
            Return _baseArray(thresholdType.UpperZero, input)

        End Get
        Set(ByVal value As Double)
            _baseArray(thresholdType.UpperZero, input) = value

        End Set
    End Property

    Public Property LowerZeroLimitOfBlockAverage(ByVal input As DigitizerInput) As Double
        Get
            Return _baseArray(thresholdType.LowerZero, input)

        End Get
        Set(ByVal value As Double)
            _baseArray(thresholdType.LowerZero, input) = value

        End Set
    End Property

    Public Property StartThreshold(ByVal input As DigitizerInput) As Double
        Get
            Return _baseArray(thresholdType.StartThres, input)

        End Get
        Set(ByVal value As Double)
            _baseArray(thresholdType.StartThres, input) = value

        End Set
    End Property

    Public Property StopThreshold(ByVal input As DigitizerInput) As Double
        Get
            Return _baseArray(thresholdType.StopThres, input)

        End Get
        Set(ByVal value As Double)
            _baseArray(thresholdType.StopThres, input) = value

        End Set
    End Property

    ''' <summary>
    ''' Derived from the stored StartThreshold value; the mode has no storage of its own.
    ''' </summary>
    Public ReadOnly Property StartThresholdMode(ByVal input As DigitizerInput) As ThresholdsAndScaleFactors.TriggerThresholds
        Get
            Return ConvertValueToTriggerThreshold(_baseArray(thresholdType.StartThres, input))
        End Get
    End Property

    Public ReadOnly Property StopThresholdMode(ByVal input As DigitizerInput) As ThresholdsAndScaleFactors.TriggerThresholds
        Get
            Return ConvertValueToTriggerThreshold(_baseArray(thresholdType.StopThres, input))
        End Get
    End Property

    Public Property ScaleFactor(ByVal input As DigitizerInput) As Double
        Get
            Return _baseArray(thresholdType.ScaleFactor, input)

        End Get
        Set(ByVal value As Double)
            _baseArray(thresholdType.ScaleFactor, input) = value

        End Set
    End Property

    ''' <summary>If a pinnedInMemory is not released properly there is memory leak.. The programmer should not assume that the GC collector does
    '''  the job, this need especially attention for [C++ only] calling.</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsPinned() As Boolean Implements IPinnable.IsPinned
        Get
            Return _isPinned
        End Get
    End Property

End Class
