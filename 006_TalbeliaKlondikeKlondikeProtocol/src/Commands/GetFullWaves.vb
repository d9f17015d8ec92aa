' Fetches every sample of one measurement's waves in a single request. While the request runs, it
' relays the transporter's progress events to its own subscribers. Cancel only forwards to the
' transporter's Cancel. The reply then goes through the base class's OK check and parsing.
Imports System.Globalization
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
Public Class GetFullWaves
    Inherits CommandWithReplyBase
    Implements IGetTheFullWavesOfAMeasurement

    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Event ProgressChanged As EventHandler(Of ProgressChangedEventArgs) Implements IReportProgress.ProgressChanged

    Public Sub Cancel() Implements ICanBeCanceled.Cancel
        CommandTransporter.Cancel()
    End Sub

    Public Function Execute(measurementId As Integer) As IdTupleDictionary Implements IGetTheFullWavesOfAMeasurement.Execute
        Dim reply = ""
        Try
            AttachToProgressChangedEvent()
            ' Under InvariantCulture, id 42 gives "GET /cache/waves/42?SamplesToSend=All". Unlike
            ' the preview command, a failed send is not retried.
            Dim command = String.Format(CultureInfo.InvariantCulture, "GET /cache/waves/{0}?SamplesToSend=All", measurementId)
            reply = CommandTransporter.SendAndReceive(command)
        Finally
            ' Detaching in Finally stops the handler from staying on the shared transporter after
            ' a failure. A leftover handler would relay each event twice on the next call.
            DettachFromProgressChangedEvent()
        End Try

        Return ParseReplay(reply)
    End Function

    Private Sub AttachToProgressChangedEvent()
        AddHandler CommandTransporter.ProgressChanged, AddressOf OnCommandTransporterProgressChangedEvent
    End Sub

    Private Sub DettachFromProgressChangedEvent()
        RemoveHandler CommandTransporter.ProgressChanged, AddressOf OnCommandTransporterProgressChangedEvent
    End Sub

    Private Sub OnCommandTransporterProgressChangedEvent(sender As Object, e As ProgressChangedEventArgs)
        RaiseEvent ProgressChanged(sender, e)
    End Sub
End Class
End Namespace
