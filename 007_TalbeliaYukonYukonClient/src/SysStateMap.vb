Imports Talbelia.Yukon.YukonClient.Contracts

''' <summary>
''' A singleton Map SysStateMap is used to convert sysStates (internal, outside of the yukon protocol specifications) to yukon states 
''' documented in Yukon protocol
''' </summary>
Public NotInheritable Class SysStateMap

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The map is created lazily. It holds one state instance per key, so every caller shares
    ''' those instances.
    ''' </summary>
    Private Shared _default As Dictionary(Of String, YukonStateBase)

    Private Shared ReadOnly _defaultLock As New Object()

    ''' <summary>
    ''' Default map for this transformation
    ''' </summary>
    Public Shared ReadOnly Property [Default] As Dictionary(Of String, YukonStateBase)
        Get
            ' Keys use the default case-sensitive comparer. The returned dictionary is the
            ' shared one, so an entry a caller adds is seen by all callers.
            If _default Is Nothing Then
                SyncLock _defaultLock
                    If _default Is Nothing Then
                        Dim map = New Dictionary(Of String, YukonStateBase)
                        map.Add("SleepPending", New SleepPendingState())
                        map.Add("SleepImminent", New SleepImminentErrorState())
                        map.Add("PoweringDown", New HostIsPoweringDownErrorState())
                        _default = map
                    End If
                End SyncLock
            End If
            Return _default
        End Get
    End Property

End Class
