''' <summary>
''' Builds one shared map on first read, from state names to state objects: SleepPending,
''' SleepImminent and PoweringDown. The second Nothing check inside the lock makes concurrent first
''' reads create the map only once. Every caller gets the same Dictionary instance, and the private
''' constructor blocks instances from outside the class.
''' </summary>
Public NotInheritable Class SysStateMap
    Private Sub New()
    End Sub

    Private Shared _default As Dictionary(Of String, Contracts.KlondikeStateBase)

    Private Shared ReadOnly _defaultLock As New Object()

    Public Shared ReadOnly Property [Default] As Dictionary(Of String, Contracts.KlondikeStateBase)
        Get
            If _default Is Nothing Then
                SyncLock _defaultLock
                    If _default Is Nothing Then
                        Dim map = New Dictionary(Of String, Contracts.KlondikeStateBase)
                        map.Add("SleepPending", New Contracts.SleepPendingState())
                        map.Add("SleepImminent", New Contracts.SleepImminentState())
                        map.Add("PoweringDown", New Contracts.NuggetIsPoweringDownState())
                        _default = map
                    End If
                End SyncLock
            End If

            Return _default
        End Get
    End Property
End Class
