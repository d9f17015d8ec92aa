' Carries the number of seconds the nugget reports before it goes to sleep, taken from a
' RawPendingSleepTimeData or given directly; the value cannot change after construction.
Imports Talbelia.Astatine.Klondike

Namespace Klondike
Public Class KlondikePendingSleepTimeData

    Private _secondsLeftUntilSleep As Integer

    Public ReadOnly Property SecondsLeftUntilSleep As Integer
        Get
            Return _secondsLeftUntilSleep
        End Get
    End Property


    Public Sub New(ByVal rawPendingSleepTimeData As RawPendingSleepTimeData)
        _secondsLeftUntilSleep = rawPendingSleepTimeData.SecondsLeftUntilSleep
    End Sub

    Public Sub New(ByVal secondsLeftUntilSleep As Integer)
        _secondsLeftUntilSleep = secondsLeftUntilSleep
    End Sub
End Class
End Namespace
