' Holds the per-input trigger thresholds, zero limits and scale factors for the digitizer in one
' 6×9 double array. The rows are the ThresholdType values and the columns are the DigitizerInput
' values. Every property reads or writes one cell, so the array is the only state. The array can
' be pinned with a GCHandle so that its memory address stays fixed while it is pinned. The sign of
' a threshold encodes its mode, and a positive stop fraction marks an input as relevant.
Imports System.Runtime.InteropServices
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer.Exceptions

Namespace Digitizer
  ''' <inheritdoc />
  Public Class ThresholdsAndScaleFactors
    Implements IPinnable
    Implements IThresholdsAndScaleFactors


#Region "Private Fields"

    ''' <summary>
    ''' Filled once from every DigitizerInput value, so that the bulk operations below reach every
    ''' input without listing them by hand.
    ''' </summary>
    Private Shared ReadOnly Inputs As IEnumerable(Of DigitizerInput)
    ''' <summary>
    ''' Bounds 5 and 8 give 6 rows and 9 columns. A DigitizerInput whose numeric value falls outside
    ''' 0–8 makes every indexer throw.
    ''' </summary>
    Private ReadOnly _baseArray As Double(,) = New Double(5, 8) {}
    Private _isPinned As Boolean = False
    Private _baseArrayHandle As GCHandle
#End Region

#Region "Constructor"

    Shared Sub New()
      Dim list = New List(Of DigitizerInput)
      list.AddRange(DirectCast(System.Enum.GetValues(GetType(DigitizerInput)), IEnumerable(Of DigitizerInput)))
      Inputs = list
    End Sub

#End Region


    ''' <summary>
    ''' Returns the live array rather than a copy, so writes through it change what the properties
    ''' report. When pinned, this is the memory whose address stays fixed.
    ''' </summary>
    Public ReadOnly Property BaseArray() As Double(,) Implements IThresholdsAndScaleFactors.BaseArray
      Get
        Return _baseArray
      End Get
    End Property

    Public ReadOnly Property IsRelevant(input As DigitizerInput) As Boolean Implements IThresholdsAndScaleFactors.IsRelevant
      Get
        ' A stop fraction of 0 or below means the input is ignored. MakeAllSensorsIrrelevant
        ' relies on this by writing 0.
        Return _baseArray(ThresholdType.StopFraction, input) > 0
      End Get
    End Property

    Public Property RelativeStopThreshold(input As DigitizerInput) As Double Implements IThresholdsAndScaleFactors.RelativeStopThreshold
      Get
        Return _baseArray(ThresholdType.StopFraction, input)
      End Get
      Set(value As Double)
        _baseArray(ThresholdType.StopFraction, input) = value
      End Set
    End Property

    Public Property UpperZeroLimitOfBlockAverage(input As DigitizerInput) As Double Implements IThresholdsAndScaleFactors.UpperZeroLimitOfBlockAverage
      Get
        Return _baseArray(ThresholdType.UpperZero, input)
      End Get
      Set(value As Double)
        _baseArray(ThresholdType.UpperZero, input) = value
      End Set
    End Property

    Public Property LowerZeroLimitOfBlockAverage(input As DigitizerInput) As Double Implements IThresholdsAndScaleFactors.LowerZeroLimitOfBlockAverage
      Get
        Return _baseArray(ThresholdType.LowerZero, input)
      End Get
      Set(value As Double)
        _baseArray(ThresholdType.LowerZero, input) = value
      End Set
    End Property

    Public Property StartThreshold(input As DigitizerInput) As Double Implements IThresholdsAndScaleFactors.StartThreshold
      Get
        Return _baseArray(ThresholdType.StartThres, input)
      End Get
      Set(value As Double)
        _baseArray(ThresholdType.StartThres, input) = value
      End Set
    End Property

    Public Property StopThreshold(input As DigitizerInput) As Double Implements IThresholdsAndScaleFactors.StopThreshold
      Get
        Return _baseArray(ThresholdType.StopThres, input)
      End Get
      Set(value As Double)
        _baseArray(ThresholdType.StopThres, input) = value
      End Set
    End Property

    Public ReadOnly Property StartThresholdMode(input As DigitizerInput) As TriggerThreshold Implements IThresholdsAndScaleFactors.StartThresholdMode
      Get
        ' The mode is carried by the sign of the stored value. For example, -500 reads as
        ' Absolute, while 500 or 0 reads as Relative.
        Return ConvertValueToTriggerThreshold(_baseArray(ThresholdType.StartThres, input))
      End Get
    End Property

    Public ReadOnly Property StopThresholdMode(input As DigitizerInput) As TriggerThreshold Implements IThresholdsAndScaleFactors.StopThresholdMode
      Get
        Return ConvertValueToTriggerThreshold(_baseArray(ThresholdType.StopThres, input))
      End Get
    End Property

    Public Property ScaleFactor(input As DigitizerInput) As Double Implements IThresholdsAndScaleFactors.ScaleFactor
      Get
        Return _baseArray(ThresholdType.ScaleFactor, input)
      End Get
      Set(value As Double)
        _baseArray(ThresholdType.ScaleFactor, input) = value
      End Set
    End Property

    Private Shared Function ConvertValueToTriggerThreshold(value As Double) As TriggerThreshold
      If value < 0 Then
        Return TriggerThreshold.Absolute
      End If
      Return TriggerThreshold.Relative
    End Function

    Public ReadOnly Property IsPinned As Boolean
      Get
        Return _isPinned
      End Get
    End Property

    ''' <summary>
    ''' Pinning twice would leak the first handle, so a second call throws
    ''' DigitizerPinnedMemoryException until UnPinInMemory runs.
    ''' </summary>
    Public Sub PinInMemory() Implements IPinnable.PinInMemory
      If _isPinned Then
        Throw New DigitizerPinnedMemoryException()
      End If
      _baseArrayHandle = GCHandle.Alloc(_baseArray, GCHandleType.Pinned)
      _isPinned = True
    End Sub
    ''' <summary>
    ''' Unpinning is allowed without a prior pin. Only an allocated handle is freed, and the flag is
    ''' always cleared.
    ''' </summary>
    Public Sub UnPinInMemory() Implements IPinnable.UnPinInMemory
      If _baseArrayHandle.IsAllocated Then
        _baseArrayHandle.Free()
      End If
      _isPinned = False
    End Sub

    ''' <summary>
    ''' Sets each start threshold to 20000000 and each stop threshold to 0, and caps the stop
    ''' fraction at 1. The cap keeps each input's relevance: a positive fraction stays positive and
    ''' 0 stays 0.
    ''' </summary>
    Public Sub ClearTriggers() Implements IThresholdsAndScaleFactors.ClearTriggers
      For Each input As DigitizerInput In Inputs
        StartThreshold(input) = 20000000
        StopThreshold(input) = 0
        If (RelativeStopThreshold(input) > 1) Then
          RelativeStopThreshold(input) = 1
        End If
      Next
    End Sub

    ''' <summary>
    ''' Writing 0 makes IsRelevant false for every input while leaving its other settings unchanged.
    ''' </summary>
    Public Sub MakeAllSensorsIrrelevant() Implements IThresholdsAndScaleFactors.MakeAllSensorsIrrelevant
      For Each input As DigitizerInput In Inputs
        RelativeStopThreshold(input) = 0
      Next
    End Sub

    ''' <summary>
    ''' These are the row numbers of _baseArray, by which the properties index it.
    ''' </summary>
    Private Enum ThresholdType
      StopFraction = 0
      UpperZero = 1
      LowerZero = 2
      StartThres = 3
      StopThres = 4
      ScaleFactor = 5
    End Enum
  End Class
End Namespace
