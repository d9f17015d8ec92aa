' Frames text packets over a stream that an injected stream creator supplies. Each packet is a
' six-character ASCII hexadecimal length prefix followed by that many ASCII payload bytes.
' Receiving reads the prefix, parses and bounds-checks it, then reads the payload through the
' chunk reader while passing on the reader's progress events. Sending builds the prefix and
' payload in one buffer and writes it in a single call. Open must run first because it sets the
' stream that every read and write shares. Read errors, unparsable prefixes and send errors close
' the stream before the exception reaches the caller.
Imports System.IO

''' <summary>
''' Provides TCP implementation for ITransportPackets interface.
''' </summary>
Public NotInheritable Class TcpPacketsTransporter
	Implements Contracts.ITransportSizedPackets
	Implements IDisposable

	Private Shared ReadOnly Property Log() As Obdedex.LogWrapper.Logger = New Obdedex.LogWrapper.Logger("Talbelia.Yukon.YukonProtocol.TcpPacketsTransporter")

	''' <summary>
	''' Equals 16^6 - 1, hexadecimal FFFFFF, the largest value that fits in the six-digit prefix.
	''' </summary>
	Private Const MaxPayloadSize As Integer = 16777215
	Private Const PrefixSize As Integer = 6

	Private Const MaxReadTries As Integer = 10
	Private Const WaitperReadTry As Integer = 500

	Private ReadOnly _streamCreator As Contracts.ICreateStreams
	Private ReadOnly _chunkReader As Contracts.IReadChunks

	Private _stream As Stream
	''' <summary>
	''' Only Open sets this to True, and Close and Dispose set it back to False; it is never checked
	''' against the stream's real state.
	''' </summary>
	Private _isSocketOpen As Boolean

	Public Event ProgressChanged(sender As Object, e As Contracts.ProgressChangedEventArgs) Implements Contracts.IReportProgress.ProgressChanged

	Public Shadows ReadOnly Property IsSocketOpen() As Boolean Implements Contracts.ITransportSizedPackets.IsSocketOpen
		Get
			Return _isSocketOpen
		End Get
	End Property

#Region "Ctor and Open"

	Public Sub New(host As String, port As Integer)
		Me.New(New TcpStreamCreator(host, port), New FixSizeChunkedStreamReader())
	End Sub

	''' <summary> Initializes a new instance of the TcpPacketsTransporter class.</summary>
	''' <param name="streamCreator">The injected IStreamCreator dependency.</param>
	''' <param name="chunkReader">The injected IReadChunks dependency.</param>
	Public Sub New(streamCreator As Contracts.ICreateStreams, chunkReader As Contracts.IReadChunks)
		_streamCreator = streamCreator
		_chunkReader = chunkReader
		_isSocketOpen = False
	End Sub
#End Region

#Region "Open Close Receive Send"

	''' <summary>Opens a connection to the remote socket.</summary>
	Public Sub Open() Implements Contracts.ITransportSizedPackets.Open
		' Each Open replaces the stream, so a transporter closed after a failure can be reopened.
		_stream = _streamCreator.CreateStream()
		_isSocketOpen = True
	End Sub

	''' <summary> Close an opened connection to the remote socket, if such connection is
	'''           opened.</summary>
	Public Sub Close() Implements Contracts.ITransportSizedPackets.Close
		_isSocketOpen = False
		_stream.Dispose()
	End Sub

	''' <summary>
	''' Receives text, designed to be used by the ICommandConnection implementation to receive the string from the socket that represents serialized and
	''' deserialized found in YukonProtocol.
	'''</summary>
	Public Function ReceivePacket() As String Implements Contracts.ITransportSizedPackets.ReceivePacket
		' The order matters because the prefix must be consumed and parsed before the payload's
		' byte count is known.
		Dim prefix As String = ReadPrefix()
		Dim payloadLength As Integer = TryToParseAndCheckPayloadLength(prefix)
		Return ReadPayload(payloadLength)
	End Function

	Private Function ReadPrefix() As String
		Dim prefixBytes As Byte() = TryReadNumberOfBytes(PrefixSize)
		Return System.Text.Encoding.ASCII.GetString(prefixBytes)
	End Function

	Private Function TryReadNumberOfBytes(count As Integer) As Byte()
		Dim readBytes As Byte() = New Byte(count - 1) {}

		Try
			readBytes = _chunkReader.Read(_stream, count)
		Catch ex As ObjectDisposedException
			' A disposed stream is reported as an IOException, so callers see the same exception
			' type as for a bad prefix. Any other exception is logged and rethrown unchanged.
			' Either way the transporter is left closed.
			Close()
			Throw New IOException("Exception occurred during Read", ex)
		Catch ex As Exception
			Log.Info("Exception caught, will close Stream silently.", ex)
			Close()
			Throw
		End Try

		Return readBytes
	End Function

	Private Function TryToParseAndCheckPayloadLength(prefix As String) As Integer
		Dim payloadLength As Integer

		Try
			payloadLength = ParseAndCheckPayloadLength(prefix)
		Catch ex As Contracts.Exceptions.PacketSizeParseException
			' Only parse failures are caught here, so a PacketSizeOutOfRangeException reaches the
			' caller without the stream being closed.
			Close()
			Throw New IOException("Exception occurred during Read", ex)
		End Try

		Return payloadLength
	End Function

	Private Shared Function ParseAndCheckPayloadLength(prefix As String) As Integer
		Dim payloadLength As Integer = 0

		' HexNumber reads the prefix as hexadecimal, so "00001A" gives 26 and "FFFFFF" gives
		' 16777215.
		If Not Integer.TryParse(prefix, Globalization.NumberStyles.HexNumber, Globalization.CultureInfo.InvariantCulture, payloadLength) Then
			Throw New Contracts.Exceptions.PacketSizeParseException("Could not determine packet size from prefix: " + prefix)
		End If

		If payloadLength > MaxPayloadSize Then
			Throw New Contracts.Exceptions.PacketSizeOutOfRangeException("Reported packet size was out of range: " & payloadLength)
		End If

		Return payloadLength
	End Function

	Private Function ReadPayload(payloadLength As Integer) As String
		Dim payloadText As String = ""

		Try
			' The handler is attached only for the payload read, so progress covers the payload
			' and not the prefix. Finally detaches it even when the read fails, so repeated
			' receives do not stack handlers.
			AttachToProgressChangedEvent()
			Dim payloadBytes As Byte() = TryReadNumberOfBytes(payloadLength)
			payloadText = System.Text.Encoding.ASCII.GetString(payloadBytes)
		Finally
			DettachFromProgressChangedEvent()
		End Try

		Return payloadText
	End Function

	''' <summary>
	''' Sends text, designed to be used by the ICommandConnection implementation to send string to the socket that represents serialized
	''' YukonProtocol request.
	'''</summary>
	Public Sub SendPacket(text As String) Implements Contracts.ITransportSizedPackets.SendPacket
		Try
			TrySendPacket(text)
		Catch ex As Exception
			Log.Info("Exception caught, will close Stream silently.", ex)
			Close()
			Throw
		End Try
	End Sub

	Private Sub TrySendPacket(text As String)
		' The character count is used as the byte count, which holds because ASCII encodes each
		' character as one byte. For example, "HELLO" gives prefix "000005" and an 11-byte buffer
		' "000005HELLO".
		Dim payloadLength As Integer = text.Length
		Dim totalTextLength As Integer = payloadLength + PrefixSize
		Dim textToSend As Byte() = New Byte(totalTextLength - 1) {}
		Dim convertedPrefix As String = payloadLength.ToString("X6", Globalization.CultureInfo.InvariantCulture)

		'copy bytes to the new array.
		Array.Copy(System.Text.Encoding.ASCII.GetBytes(convertedPrefix), 0, textToSend, 0, PrefixSize)
		Array.Copy(System.Text.Encoding.ASCII.GetBytes(text), 0, textToSend, PrefixSize, payloadLength)

		' Prefix and payload go out in one write instead of two separate ones.
		_stream.Write(textToSend, 0, totalTextLength)
	End Sub

#End Region

	Public Sub Cancel() Implements Contracts.ITransportSizedPackets.Cancel
		' Only the chunk reader is cancelled, so this affects receives and not sends.
		_chunkReader.Cancel()
	End Sub

	Private Sub AttachToProgressChangedEvent()
		AddHandler _chunkReader.ProgressChanged, AddressOf OnFixSizeChunkedStreamReaderProgressChanged
	End Sub

	Private Sub DettachFromProgressChangedEvent()
		RemoveHandler _chunkReader.ProgressChanged, AddressOf OnFixSizeChunkedStreamReaderProgressChanged
	End Sub

	Private Sub OnFixSizeChunkedStreamReaderProgressChanged(sender As Object, e As Contracts.ProgressChangedEventArgs)
		RaiseEvent ProgressChanged(sender, e)
	End Sub

#Region "IDisposable Support"

	' To detect redundant calls
	Private disposedValue As Boolean

	' IDisposable
	Private Sub Dispose(disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
				' The null check covers a transporter that is disposed without ever being opened.
				If _stream IsNot Nothing Then _stream.Dispose()
				_isSocketOpen = False
			End If
		End If
		' The flag is set after the check, so a second Dispose does nothing.
		Me.disposedValue = True
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		System.GC.SuppressFinalize(Me)
	End Sub

#End Region

End Class
