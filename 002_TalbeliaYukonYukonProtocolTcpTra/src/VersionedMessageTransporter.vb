Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace Global.Talbelia.Yukon.YukonProtocol

    ''' <summary>
    ''' Speaks the versioned text protocol over a packet transporter: each command goes out as
    ''' " 1 " &amp; command &amp; " " &amp; CRLF, and the three version characters are removed from the
    ''' reply. This one opens the packet connection for every command and closes it after the
    ''' reply.
    ''' </summary>
    Public Class VersionedMessageTransporter
        Implements ITransportCommands

        Private Const CloseConnectionCommand As String = "DELETE /system/connection"

        Public Event ProgressChanged As EventHandler(Of ProgressChangedEventArgs) Implements IReportProgress.ProgressChanged

        Public Sub New(transporter As ITransportSizedPackets)
            Me.Transporter = transporter
        End Sub

        Protected Friend ReadOnly Property Transporter As ITransportSizedPackets

        Protected Shared Function WrapCommand(command As String) As String
            Return " 1 " & command & " " & vbCrLf
        End Function

        ''' <summary>
        ''' Null or whitespace replies are returned unchanged.
        ''' </summary>
        Protected Shared Function RemoveCommandVersion(reply As String) As String
            If Not String.IsNullOrWhiteSpace(reply) Then
                reply = reply.Remove(0, 3)
            End If
            Return reply
        End Function

        ''' <summary>
        ''' Progress of the reply's payload is passed on while the reply is read.
        ''' </summary>
        Public Function SendAndReceive(command As String) As String Implements ITransportCommands.SendAndReceive
            OpenConnection()
            AddHandler Transporter.ProgressChanged, AddressOf OnTransporterProgressChanged
            Try
                Transporter.SendPacket(WrapCommand(command))
                Return RemoveCommandVersion(Transporter.ReceivePacket())
            Finally
                RemoveHandler Transporter.ProgressChanged, AddressOf OnTransporterProgressChanged
                EndCommand()
            End Try
        End Function

        Public Sub Send(command As String) Implements ITransportCommands.Send
            OpenConnection()
            Try
                Transporter.SendPacket(WrapCommand(command))
            Finally
                EndCommand()
            End Try
        End Sub

        Public Sub Cancel() Implements ICanBeCanceled.Cancel
            Transporter.Cancel()
        End Sub

        ''' <summary>
        ''' Tells the host to close its side (no reply is read), then releases the connection.
        ''' Does nothing when no connection is open.
        ''' </summary>
        Public Sub Close() Implements ITransportCommands.Close
            If Transporter.IsSocketOpen Then
                Transporter.SendPacket(WrapCommand(CloseConnectionCommand))
                Transporter.Close()
            End If
        End Sub

        ''' <summary>
        ''' Opens the packet connection unless it is open already.
        ''' </summary>
        Protected Sub OpenConnection()
            If Not Transporter.IsSocketOpen Then Transporter.Open()
        End Sub

        ''' <summary>
        ''' Called after every command; this transporter closes the connection again.
        ''' </summary>
        Protected Overridable Sub EndCommand()
            If Transporter.IsSocketOpen Then Transporter.Close()
        End Sub

        Private Sub OnTransporterProgressChanged(sender As Object, e As ProgressChangedEventArgs)
            RaiseEvent ProgressChanged(sender, e)
        End Sub

    End Class

    ''' <summary>
    ''' Like VersionedMessageTransporter, but the connection stays open between commands. A
    ''' connection the packet transporter closed after an error is opened again by the next
    ''' command.
    ''' </summary>
    Public Class VersionedMessageKeepConnectionAliveTransporter
        Inherits VersionedMessageTransporter

        Public Sub New(transporter As ITransportSizedPackets)
            MyBase.New(transporter)
        End Sub

        Protected Overrides Sub EndCommand()
        End Sub

    End Class

End Namespace
