''' <summary>
''' A trial state as read from storage.
''' </summary>
Friend Class StoredTrialMode
    Implements IAmATrialMode

    ''' <summary>
    ''' Stores the three values unchecked; TrialModeStorage builds one for a new or unreadable
    ''' trial, and TrialModeSerializer builds one from parsed XML attributes.
    ''' </summary>
    Public Sub New(measurementsRemainingCount As Integer, isTrialModeActive As Boolean, isTemporary As Boolean)
        Me.MeasurementsRemainingCount = measurementsRemainingCount
        Me.IsTrialModeActive = isTrialModeActive
        Me.IsTemporary = isTemporary
    End Sub

    Public ReadOnly Property MeasurementsRemainingCount As Integer Implements IAmATrialMode.MeasurementsRemainingCount
    Public ReadOnly Property IsTrialModeActive As Boolean Implements IAmATrialMode.IsTrialModeActive
    Public ReadOnly Property IsTemporary As Boolean Implements IAmATrialMode.IsTemporary
End Class
