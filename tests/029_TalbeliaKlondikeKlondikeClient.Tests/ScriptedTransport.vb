Imports Talbelia.Klondike.KlondikeProtocol.Contracts

''' <summary>
''' Takes the place of the Klondike transport, which the tree does not hold: records each command
''' and answers it with the next reply the test gave for its first line (the last one repeats).
''' </summary>
Friend Class ScriptedTransport
    Implements ITransportCommands

    Private ReadOnly _sent As New List(Of String)
    Private ReadOnly _replies As New Dictionary(Of String, Queue(Of String))
    Public Closed As Boolean

    Public Event ProgressChanged As EventHandler(Of ProgressChangedEventArgs) Implements IReportProgress.ProgressChanged

    Public Sub Answer(command As String, ParamArray replies As String())
        _replies(command) = New Queue(Of String)(replies)
    End Sub

    Public ReadOnly Property Sent As String()
        Get
            SyncLock _sent
                Return _sent.ToArray()
            End SyncLock
        End Get
    End Property

    Public Function SendAndReceive(command As String) As String Implements ITransportCommands.SendAndReceive
        SyncLock _sent
            _sent.Add(command)
            Dim replies = _replies(command.Split({vbCrLf}, StringSplitOptions.None)(0))
            Return If(replies.Count > 1, replies.Dequeue(), replies.Peek())
        End SyncLock
    End Function

    Public Sub Send(command As String) Implements ITransportCommands.Send
    End Sub

    Public Sub Close() Implements ITransportCommands.Close
        Closed = True
    End Sub

    Public Sub Cancel() Implements ICanBeCanceled.Cancel
    End Sub
End Class
