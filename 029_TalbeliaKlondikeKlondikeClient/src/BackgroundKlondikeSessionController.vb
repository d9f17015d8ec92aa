Imports Talbelia.Klondike.KlondikeClient.Contracts

''' <summary>
''' This class is making sure the Klondike Session gets a Task of its own.
''' foreground execution of IControlAKlondikeSession.Start() should be avoided in Applications
''' </summary>
Public Class BackgroundKlondikeSessionController
    Implements IControlAKlondikeSession
    ''' <summary>
    ''' Every call is forwarded to this wrapped session; only Start moves it onto another thread.
    ''' </summary>
    ReadOnly _client As IControlAKlondikeSession

    Public Sub New(client As IControlAKlondikeSession)
        _client = client
    End Sub

    ''' <summary>
    ''' This method starts a new Klondike Session in a dedicated (TPL) task
    ''' </summary>
    Public Sub Start() Implements _
        IControlAKlondikeSession.Start
        ' TPL will be used here to run Klondike the Client in a new task
        Task.Run(AddressOf _client.Start)
    End Sub

    ''' <summary>
    ''' This method stops the Klondike Session
    ''' </summary>
    Public Sub [Stop]() Implements _
        IControlAKlondikeSession.Stop
        ' Stop runs on the caller's thread, so it can arrive while Start is still running on the
        ' pool task.
        _client.Stop()
    End Sub
End Class
