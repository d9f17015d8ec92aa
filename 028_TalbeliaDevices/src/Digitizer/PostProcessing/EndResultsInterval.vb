' Read-only carrier of the start and stop sample shifts for end results, plus a flag saying
' whether the interval can be used.
Namespace Digitizer.PostProcessing
  Public Structure EndResultsInterval

    Friend Sub New(startSampleShift As Double, stopSampleShift As Double, isValid As Boolean)
      Me.StartSampleShift = startSampleShift
      Me.StopSampleShift = stopSampleShift
      Me.IsValid = isValid
    End Sub

    Friend ReadOnly Property StartSampleShift() As Double
    Friend ReadOnly Property StopSampleShift() As Double
    Friend ReadOnly Property IsValid() As Boolean

  End Structure
End Namespace
