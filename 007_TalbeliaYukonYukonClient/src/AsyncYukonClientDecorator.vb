Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonClient.Contracts

''' <summary>
''' Runs the wrapped session's Start on a background task, so the caller returns at once while
''' the session (which blocks for as long as it runs) goes on. Stop is passed on directly.
''' </summary>
Public Class AsyncYukonClientDecorator
    Implements IControlAYukonSession

    Private Shared ReadOnly _log As New Logger(GetType(AsyncYukonClientDecorator).FullName)
    Private ReadOnly _client As IControlAYukonSession

    Public Sub New(client As IControlAYukonSession)
        If client Is Nothing Then Throw New ArgumentNullException(NameOf(client))
        _client = client
    End Sub

    ''' <summary>
    ''' An exception from the wrapped Start is logged; there is no caller left to receive it.
    ''' </summary>
    Public Sub Start() Implements IControlAYukonSession.Start
        Task.Run(Sub()
                     Try
                         _client.Start()
                     Catch ex As Exception
                         _log.Error("Session start failed", ex)
                     End Try
                 End Sub)
    End Sub

    Public Sub [Stop]() Implements IControlAYukonSession.Stop
        _client.Stop()
    End Sub

End Class
