Imports Talbelia.Klondike.KlondikeProtocol.Contracts

''' <summary>
''' Takes the place of the Klondike transport, which the tree does not hold: records each command
''' and answers it with the reply the test gave for its first line.
''' </summary>
Friend Class ScriptedTransport
    Implements ITransportCommands

    Public ReadOnly Sent As New List(Of String)
    Public ReadOnly Replies As New Dictionary(Of String, Func(Of String))
    Public Closed As Boolean

    Public Event ProgressChanged As EventHandler(Of ProgressChangedEventArgs) Implements IReportProgress.ProgressChanged

    Public Sub Answer(command As String, reply As String)
        Replies(command) = Function() reply
    End Sub

    Public Sub RaiseProgress(progress As Double)
        RaiseEvent ProgressChanged(Me, New ProgressChangedEventArgs(progress))
    End Sub

    Public Function SendAndReceive(command As String) As String Implements ITransportCommands.SendAndReceive
        Sent.Add(command)
        Return Replies(command.Split({vbCrLf}, StringSplitOptions.None)(0))()
    End Function

    Public Sub Send(command As String) Implements ITransportCommands.Send
        Sent.Add(command)
    End Sub

    Public Sub Close() Implements ITransportCommands.Close
        Closed = True
    End Sub

    Public Sub Cancel() Implements ICanBeCanceled.Cancel
    End Sub
End Class
