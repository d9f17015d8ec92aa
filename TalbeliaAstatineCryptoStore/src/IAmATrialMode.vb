''' <summary>
''' The trial state: measurements left, whether the trial still applies, and whether the state is
''' only a temporary one because the stored state could not be read.
''' </summary>
Public Interface IAmATrialMode
    ReadOnly Property MeasurementsRemainingCount As Integer
    ReadOnly Property IsTrialModeActive As Boolean
    ReadOnly Property IsTemporary As Boolean
End Interface
