Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Imports Xunit

Public Class TransporterBaseTests

    ''' <summary>
    ''' A packet transport that records what it is sent.
    ''' </summary>
    Private Class RecordingPackets
        Implements ITransportSizedPackets

        Public ReadOnly Sent As New List(Of String)
        ''' <summary>
        ''' The property starts True, so the test can see that Close set it to False.
        ''' </summary>
        Public Property IsSocketOpen As Boolean = True Implements ITransportSizedPackets.IsSocketOpen
        Public Event ProgressChanged As EventHandler(Of ProgressChangedEventArgs) Implements IReportProgress.ProgressChanged

        Public Sub Open() Implements ITransportSizedPackets.Open
        End Sub
        Public Sub SendPacket(text As String) Implements ITransportSizedPackets.SendPacket
            Sent.Add(text)
        End Sub
        Public Function ReceivePacket() As String Implements ITransportSizedPackets.ReceivePacket
            ' Every receive returns an empty packet, because closing needs no reply.
            Return ""
        End Function
        Public Sub Close() Implements ITransportSizedPackets.Close
            IsSocketOpen = False
        End Sub
        Public Sub Cancel() Implements ICanBeCanceled.Cancel
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' The overrides do nothing, so only Close, inherited from VersionedMessageTransporterBase,
    ''' does any work in this test.
    ''' </summary>
    Private Class Transporter
        Inherits VersionedMessageTransporterBase
        Public Sub New(packets As ITransportSizedPackets)
            MyBase.New(packets)
        End Sub
        Public Overrides Function SendAndReceive(command As String) As String
            Return ""
        End Function
        Public Overrides Sub Send(command As String)
        End Sub
        Public Overrides Sub Cancel()
        End Sub
    End Class

    <Fact>
    Public Sub ClosingTellsTheDeviceOnceThenReleasesTheSocket()
        Dim packets As New RecordingPackets
        Dim commands As ITransportCommands = New Transporter(packets)

        commands.Close()
        ' The second Close must send nothing more, so the device is told only once.
        commands.Close()

        ' The closing command is framed like every other versioned command: " 1 ", the command, a
        ' space, then CR LF.
        Assert.Equal({" 1 DELETE /system/connection " & vbCrLf}, packets.Sent)
        Assert.False(packets.IsSocketOpen)
    End Sub

End Class
