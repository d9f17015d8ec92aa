' Downloads all samples of a measurement's waves, one chunk per call, and returns the parsed
' reply. While the request runs, progress events from the shared transporter are forwarded as this
' command's own ProgressChanged event. Cancel goes straight to the transporter, so it affects
' whatever request that transporter is handling.
Imports System.Globalization
Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class GetFullWaves
    Inherits CommandWithReplyBase
    Implements IGetTheFullWavesOfAMeasurement

    Public Event ProgressChanged As EventHandler(Of ProgressChangedEventArgs) Implements IGetTheFullWavesOfAMeasurement.ProgressChanged

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    ''' <summary>
    ''' Has no effect on this object's own state; only the transporter is told to cancel.
    ''' </summary>
    Public Sub Cancel() Implements IGetTheFullWavesOfAMeasurement.Cancel
        CommandTransporter.Cancel()
    End Sub

    ''' <summary>
    ''' This overload always asks for chunk 0.
    ''' </summary>
    Public Function Execute(ByVal measurementId As Integer) As IdTupleDictionary Implements IGetTheFullWavesOfAMeasurement.Execute
        Return Execute(measurementId, 0)
    End Function

    ''' <summary>
    ''' The handler is attached only around the send and removed in Finally, so an exception cannot
    ''' leave it subscribed. Parsing happens after detaching, so parse errors raise no progress
    ''' events.
    ''' </summary>
    Public Function Execute(ByVal measurementId As Integer, ByVal chunkIndex As Integer) As IdTupleDictionary Implements IGetTheFullWavesOfAMeasurement.Execute
        Dim reply As String = ""
        Try
            AttachToProgressChangedEvent()
            ' For example, measurement 7 and chunk 2 give "GET
            ' /cache/waves/7?SamplesToSend=All&Chunk=2".
            Dim stringCommand = String.Format(CultureInfo.InvariantCulture, "GET /cache/waves/{0}?SamplesToSend=All&Chunk={1}", measurementId, chunkIndex)
            reply = CommandTransporter.SendAndReceive(stringCommand)
        Finally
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

    ''' <summary>
    ''' Passes the transporter's sender and arguments through unchanged, so listeners see the
    ''' transporter as the sender.
    ''' </summary>
    Private Sub OnCommandTransporterProgressChangedEvent(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        RaiseEvent ProgressChanged(sender, e)
    End Sub
End Class
