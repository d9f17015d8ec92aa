' Wraps a session controller so that starting it can be followed by a caller's action. The action
' runs only when the state owner no longer reports an OfflineState once Start returns, and Stop
' passes straight through.
Imports Talbelia.Yukon.YukonClient.Contracts

Public Class RunAfterStartYukonClientDecorator : Implements IControlAYukonSessionWithActionAfterStart

    Private ReadOnly _client As IControlAYukonSession
    Private ReadOnly _stateOwner As IAmAYukonClient

    Public Sub New(client As IControlAYukonSession, stateOwner As IAmAYukonClient)

        _client = client
        _stateOwner = stateOwner

    End Sub

    Public Sub Start(action As System.Action) Implements IControlAYukonSessionWithActionAfterStart.Start

        _client.Start()
        If TypeOf _stateOwner.State IsNot OfflineState Then

            If action IsNot Nothing Then
                action()
            End If

        End If

    End Sub

    Public Sub [Stop]() Implements IControlAYukonSessionWithActionAfterStart.Stop

        _client.Stop()

    End Sub

End Class
