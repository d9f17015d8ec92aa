Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonClient.Contracts

''' <summary>
''' Starts the client on a background task and blocks the caller until the connect attempt has
''' ended: the client reports a state other than ConnectingState, or its Start returns. When that
''' takes longer than the timeout, ConnectionTimedOutErrorState is reported and Start returns.
''' </summary>
Public Class BlockUntilConnectedAsyncYukonClientDecorator
    Implements IControlAYukonSession, IReportAYukonState

    Private Shared ReadOnly _log As New Logger(GetType(BlockUntilConnectedAsyncYukonClientDecorator).FullName)
    ''' <summary>
    ''' Used by the one-argument constructor. A start that neither leaves ConnectingState nor
    ''' returns within 30 seconds is reported as timed out.
    ''' </summary>
    Private Shared ReadOnly DefaultTimeout As TimeSpan = TimeSpan.FromSeconds(30)

    Private ReadOnly _client As IAmAYukonClient
    Private ReadOnly _timeout As TimeSpan

    ''' <summary>
    ''' Raised only for the timeout; the client's own state changes are not forwarded through this
    ''' event.
    ''' </summary>
    Public Event StateChanged As EventHandler(Of YukonStateChangedEventArgs) Implements IReportAYukonState.StateChanged

    Public Sub New(client As IAmAYukonClient)
        Me.New(client, DefaultTimeout)
    End Sub

    Public Sub New(client As IAmAYukonClient, timeout As TimeSpan)
        If client Is Nothing Then Throw New ArgumentNullException(NameOf(client))
        _client = client
        _timeout = timeout
    End Sub

    Public Sub Start() Implements IControlAYukonSession.Start
        ' Set by the state handler or by the task's Finally, whichever comes first; a second Set
        ' changes nothing.
        Dim connectAttemptEnded As New ManualResetEventSlim(False)
        Dim onStateChanged As EventHandler(Of YukonStateChangedEventArgs) =
            Sub(sender, e)
                ' Any state other than ConnectingState ends the wait, error states included, so
                ' Start returns as soon as the attempt succeeds or fails.
                If TypeOf e.State IsNot ConnectingState Then connectAttemptEnded.Set()
            End Sub
        ' Subscribed before the task starts so that an early state change is not missed.
        AddHandler _client.StateChanged, onStateChanged
        Try
            Task.Run(Sub()
                         Try
                             _client.Start()
                         Catch ex As Exception
                             _log.Error("Session start failed", ex)
                         Finally
                             connectAttemptEnded.Set()
                         End Try
                     End Sub)
            ' On timeout the background Start keeps running; only the caller stops waiting.
            If Not connectAttemptEnded.Wait(_timeout) Then
                _log.Warn("Connecting took longer than " & _timeout.ToString())
                RaiseEvent StateChanged(Me, New YukonStateChangedEventArgs(New ConnectionTimedOutErrorState))
            End If
        Finally
            ' Removed even on timeout, so states that the still running Start reports later no
            ' longer reach this call's handler.
            RemoveHandler _client.StateChanged, onStateChanged
        End Try
    End Sub

    Public Sub [Stop]() Implements IControlAYukonSession.Stop
        _client.Stop()
    End Sub

End Class
