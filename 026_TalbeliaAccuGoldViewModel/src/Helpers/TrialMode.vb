' Holds an immutable trial state made of three values: the remaining measurement count, whether
' trial restrictions are active, and whether the state is temporary. The factory methods fix the
' allowed combinations. A new trial is active with 200. An expired trial is active with 0. A
' postponed trial is active with 50. An unlocked trial is inactive with 200. A temporarily
' suspended trial is inactive and temporary with 200.
Imports Talbelia.Astatine.CryptoStore

Namespace Helpers
Public Class TrialMode
  Implements IAmATrialMode

  Private Const MeasurementLimit As Integer = 200
  Private Const ExtendedTrialLimit As Integer = 50
  Private Const ExpiredTrialLimit As Integer = 0

  Private _measurementCount As Integer
  Private _isTrialModeActive As Boolean
  Private _isTemporary As Boolean

  ''' <summary>
  ''' Returns the count given at construction; nothing here decrements it, so a new count needs a
  ''' new instance.
  ''' </summary>
  Public ReadOnly Property MeasurementsRemainingCount As Integer Implements IAmATrialMode.MeasurementsRemainingCount
    Get
      Return _measurementCount
    End Get
  End Property

  Public ReadOnly Property IsTrialModeActive As Boolean Implements IAmATrialMode.IsTrialModeActive
    Get
      Return _isTrialModeActive
    End Get
  End Property

  Public ReadOnly Property IsTemporary As Boolean Implements IAmATrialMode.IsTemporary
    Get
      Return _isTemporary
    End Get
  End Property

  Public Sub New(ByVal measurementCount As Integer, ByVal isTrialModeActive As Boolean)
    Me.New(measurementCount, isTrialModeActive, False)
  End Sub

  Public Sub New(ByVal measurementCount As Integer, ByVal isTrialModeActive As Boolean, ByVal isTemporary As Boolean)
    _measurementCount = measurementCount
    _isTrialModeActive = isTrialModeActive
    _isTemporary = isTemporary
  End Sub

  Public Shared Function StartNewTrial() As IAmATrialMode
    Return New TrialMode(MeasurementLimit, True)
  End Function

  Public Shared Function CreateExpiredTrial() As IAmATrialMode
    Return New TrialMode(ExpiredTrialLimit, True)
  End Function

  Public Shared Function CreateUnlockedTrial() As IAmATrialMode
    Return New TrialMode(MeasurementLimit, False)
  End Function

  Public Shared Function CreatePostponedTrial() As IAmATrialMode
    Return New TrialMode(ExtendedTrialLimit, True)
  End Function

  Public Shared Function CreateTemporarySuspendedTrial() As IAmATrialMode
    Return New TrialMode(MeasurementLimit, False, True)
  End Function
End Class
End Namespace
