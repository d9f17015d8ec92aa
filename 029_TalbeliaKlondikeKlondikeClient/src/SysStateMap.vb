''' <summary>
''' Maps device state names to client state objects.
''' </summary>
Public NotInheritable Class SysStateMap
    Private Sub New()
    End Sub

    Private Shared _default As Dictionary(Of String, Contracts.KlondikeStateBase)

    ''' <summary>
    ''' Built on first read, then every caller gets the same dictionary and state instances.
    ''' </summary>
    Public Shared ReadOnly Property [Default] As Dictionary(Of String, Contracts.KlondikeStateBase)
        Get
            If _default Is Nothing Then
                _default = New Dictionary(Of String, Contracts.KlondikeStateBase)
                ' Keys use the default ordinal comparer, so a name must match exactly, including
                ' case.
                _default.Add("SleepPending", New Contracts.SleepPendingState())
                _default.Add("SleepImminent", New Contracts.SleepImminentState())
                _default.Add("PoweringDown", New Contracts.NuggetIsPoweringDownState())
            End If

            Return _default
        End Get
    End Property
End Class
