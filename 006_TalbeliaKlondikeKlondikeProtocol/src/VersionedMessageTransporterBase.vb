Imports Talbelia.Klondike.KlondikeProtocol.Contracts

''' <summary>
''' Base class for versioned message transporters
''' </summary>
Public MustInherit Class VersionedMessageTransporterBase
    Implements ITransportCommands, IDisposable

    Protected Sub New(transporter As ITransportSizedPackets)
        _Transporter = transporter
    End Sub

    ''' <summary>
    ''' Adds the command versions, carriage returns and line feeds 
    ''' </summary>
    Protected Shared Function WrapCommand(command As String) As String
        ' Prefixes version " 1 " and appends a space and CRLF, so "GET /x" becomes " 1 GET /x
        ' \r\n". The prefix is three characters, the same count RemoveCommandVersion strips.
        Return " 1 " & command & " " & vbCrLf
    End Function

    ''' <summary>
    ''' Removes the first three characters from the reply
    ''' </summary>
    Protected Shared Function RemoveCommandVersion(reply As String) As String
        If Not String.IsNullOrWhiteSpace(reply) Then
            ' Null or whitespace replies are returned unchanged; a non-blank reply shorter
            ' than three characters makes Remove throw.
            reply = reply.Remove(0, 3)
        End If
        Return reply
    End Function

#Region " Interface IDisposable "

    ''' <summary>
    ''' Closes the connections and releases the transport resources
    ''' </summary>
    Public Sub Close() Implements IDisposable.Dispose, ITransportCommands.Close
        ' Does nothing when the socket is already closed. The close command must be sent
        ' before Transporter.Close, since it cannot go out once the socket is released.
        If Transporter.IsSocketOpen Then

            Try
                ' tell server to close its port
                TellServerToCloseConnection()
            Finally
                ' release resources
                Transporter.Close()
            End Try
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Issues a DELETE request for closing the connection
    ''' </summary>
    Private Sub TellServerToCloseConnection()
        Dim closeCommand As String = WrapCommand("DELETE /system/connection")

        ' Sent without reading a reply.
        Transporter.SendPacket(closeCommand)
    End Sub

#Region " Progress Change Events "

    ''' <summary>
    ''' Triggered when the percent of the progress changes
    ''' </summary>
    Public Event ProgressChanged As EventHandler(Of ProgressChangedEventArgs) Implements IReportProgress.ProgressChanged

    ''' <summary>
    ''' Adds the event handler for the transporter progress change event
    ''' </summary>
    Protected Sub AttachToProgressChangedEvent()
        ' Each call adds another handler, so attaching twice raises every event twice.
        AddHandler Transporter.ProgressChanged, AddressOf OnTransporterProgressChangedEvent
    End Sub

    ''' <summary>
    ''' Removes the event handler for the transporter progress change event
    ''' </summary>
    Protected Sub DetachFromProgressChangedEvent()
        RemoveHandler Transporter.ProgressChanged, AddressOf OnTransporterProgressChangedEvent
    End Sub

    ''' <summary>
    ''' Triggered when the percent of the progress changes
    ''' </summary>
    Protected Sub OnTransporterProgressChangedEvent(sender As Object, e As ProgressChangedEventArgs)
        ' Passes on the transporter as sender, not this object.
        RaiseEvent ProgressChanged(sender, e)
    End Sub


#End Region

#Region " Abstract Service Calls "

    ''' <summary>
    ''' Sends a command to a server and waits for its reply
    ''' </summary>
    ''' <returns>the response from the server</returns>
    Public MustOverride Function SendAndReceive(command As String) As String Implements ITransportCommands.SendAndReceive

    ''' <summary>
    ''' Sends a command to a server without waiting for its reply
    ''' </summary>
    Public MustOverride Sub Send(command As String) Implements ITransportCommands.Send

    ''' <summary>
    ''' Cancel a pending transfer of data, if none are taking place then ignore
    ''' </summary>
    Public MustOverride Sub Cancel() Implements ICanBeCanceled.Cancel

#End Region


    Protected Friend ReadOnly Property Transporter As ITransportSizedPackets

End Class
