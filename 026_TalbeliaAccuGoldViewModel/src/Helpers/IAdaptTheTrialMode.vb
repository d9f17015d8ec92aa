' Reports whether trial mode is active and how many measurements remain, and can unlock it.
Imports System

Namespace Helpers
Public Interface IAdaptTheTrialMode

    ReadOnly Property IsTrialModeActive As Boolean
    ReadOnly Property MeasurementsRemainingCount As Integer

    Sub Unlock()
End Interface
End Namespace
