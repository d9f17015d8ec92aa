Imports System.IO
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The framing rules of the TCP transport: a six-digit upper-case hex length, then the ASCII
''' payload; the versioned layer above it.
''' </summary>
Public Class TransportTests

    ''' <summary>
    ''' Framing sums for this test: the command " 1 GET /system/state " plus CR LF is 23 characters,
    ''' which is 0x17, so the peer must read the prefix "000017" followed by the command, 6 + 23 =
    ''' 29 characters in all.
    ''' </summary>
    <Fact>
    Public Sub PacketsCarryASixDigitHexLengthPrefixAndLongPayloadsReportProgress()
        Using peer As New LoopbackPeer
            Dim transporter As New TcpPacketsTransporter("127.0.0.1", peer.Port)
            transporter.Open()
            peer.Accept()
            Dim progress As New List(Of Double)
            AddHandler transporter.ProgressChanged, Sub(s, e) progress.Add(e.Progress)

            transporter.SendPacket(" 1 GET /system/state " & vbCrLf)
            Dim payload = New String("x"c, 10000)
            ' "002710" is hex for 10000, the exact length of the payload of x's, so ReceivePacket
            ' must return the whole string after the prefix and nothing more.
            peer.WriteRaw("002710" & payload)

            Assert.Equal("000017 1 GET /system/state " & vbCrLf, peer.ReadRaw(29))
            Assert.Equal(payload, transporter.ReceivePacket())
            ' A 10000-character payload must be reported in several steps that end at exactly 1.0,
            ' not as a single completion event.
            Assert.True(progress.Count >= 3)
            Assert.Equal(1.0, progress.Last())
            transporter.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub ABadPrefixOrACutPayloadFailsTheReadAndClosesTheConnection()
        Using peer As New LoopbackPeer
            Dim transporter As New TcpPacketsTransporter("127.0.0.1", peer.Port)
            transporter.Open()
            peer.Accept()

            ' "00G012" holds a G, which is not a hex digit, so the prefix cannot be parsed.
            peer.WriteRaw("00G012 1 OK")
            ' The parse failure surfaces as an IOException, with PacketSizeParseException as the
            ' inner exception, and the socket is closed.
            Dim badPrefix = Assert.Throws(Of IOException)(Function() transporter.ReceivePacket())
            Assert.IsType(Of PacketSizeParseException)(badPrefix.InnerException)
            Assert.False(transporter.IsSocketOpen)

            ' Open must work again after a failed read, so a broken connection can be replaced on
            ' the same instance.
            transporter.Open()
            peer.Accept()
            ' "000010" announces 16 characters, but only the 5 characters of " 1 OK" arrive before
            ' the peer closes, so the read is cut short.
            peer.WriteRaw("000010 1 OK")
            peer.CloseConnection()
            Assert.Throws(Of IOException)(Function() transporter.ReceivePacket())
            Assert.False(transporter.IsSocketOpen)
        End Using
    End Sub

    <Fact>
    Public Sub VersionedTransporterWrapsCommandsKeepsTheConnectionAndReopensALostOne()
        Using peer As New LoopbackPeer
            Dim transporter As New VersionedTcpPacketsKeepConnectionAliveTransporter("127.0.0.1", peer.Port)

            ' No Open call is made here: SendAndReceive connects on its own, as the Accept that
            ' follows shows, and it blocks for the reply, so it runs on a task while the test
            ' thread plays the peer.
            Dim first = Threading.Tasks.Task.Run(Function() transporter.SendAndReceive("GET /system/state"))
            peer.Accept()
            Assert.Equal(" 1 GET /system/state " & vbCrLf, peer.ReadPacket())
            ' The length 9 covers " 1 OK" (5), CR LF (2) and "{}" (2), and the result is the reply
            ' with its leading " 1 " removed.
            peer.WriteRaw("000009 1 OK" & vbCrLf & "{}")
            Assert.Equal("OK" & vbCrLf & "{}", first.Result)

            ' The same connection carries the next command.
            Dim second = Threading.Tasks.Task.Run(Function() transporter.SendAndReceive("PUT /measuring/start"))
            Assert.Equal(" 1 PUT /measuring/start " & vbCrLf, peer.ReadPacket())
            ' "000005" matches the 5 characters of " 1 OK", and no body follows the status.
            peer.WriteRaw("000005 1 OK")
            Assert.Equal("OK", second.Result)

            ' A connection the host dropped fails the command; the next one connects again.
            peer.CloseConnection()
            ' Only some exception is required when the host has dropped the connection, and its
            ' type is not pinned down.
            Assert.ThrowsAny(Of Exception)(Function() transporter.SendAndReceive("GET /system/state"))
            ' The next command reconnects on its own, so the peer has to accept a new connection.
            Dim third = Threading.Tasks.Task.Run(Function() transporter.SendAndReceive("GET /system/state"))
            peer.Accept()
            Assert.Equal(" 1 GET /system/state " & vbCrLf, peer.ReadPacket())
            peer.WriteRaw("000005 1 OK")
            Assert.Equal("OK", third.Result)

            ' Closing tells the host, without waiting for a reply.
            transporter.Close()
            ' Close sends this packet and returns without reading anything.
            Assert.Equal(" 1 DELETE /system/connection " & vbCrLf, peer.ReadPacket())
            transporter.Dispose()
        End Using
    End Sub

End Class
