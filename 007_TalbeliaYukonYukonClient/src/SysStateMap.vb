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

    ''' <summary>
    ''' Default map for this transformation
    ''' </summary>
    Public Shared ReadOnly Property [Default] As Dictionary(Of String, YukonStateBase)
        Get
            ' Keys use the default case-sensitive comparer. The returned dictionary is the
            ' shared one, so an entry a caller adds is seen by all callers.
            If _default Is Nothing Then
                _default = New Dictionary(Of String, YukonStateBase)
                _default.Add("SleepPending", New SleepPendingState())
                _default.Add("SleepImminent", New SleepImminentErrorState())
                _default.Add("PoweringDown", New HostIsPoweringDownErrorState())
            End If
            Return _default
        End Get
    End Property

End Class
