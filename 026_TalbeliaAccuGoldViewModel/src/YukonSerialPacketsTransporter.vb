' Serial transport for size-prefixed text packets. Each packet travels as a six-digit uppercase
' hex length in ASCII, followed by the ASCII payload. The constructors chain down to a serial port
' provider built from the port name and a Yukon port scanner. Open takes a port from that provider
' and keeps its base stream for later reads and writes. ReceivePacket reads the prefix, parses it,
' then reads exactly that many payload bytes through the chunk reader, passing on its progress
' events during the payload read. Read failures, send failures and an unparsable prefix close the
' port before the exception leaves, so the caller must call Open again.
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions
Imports Talbelia.Yukon.YukonClient.Contracts.Exceptions
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Threading
Imports Talbelia.Yukon.YukonProtocol
Imports Obdedex.BuildingBlocks.Serial.Contract
Imports Obdedex.BuildingBlocks.Serial

Public Class YukonSerialPacketsTransporter
    Implements ITransportSizedPackets

    Public Sub New()
        MyClass.New("auto")
    End Sub

    ''' <param name="port">Port name to use for a connection eg. "COM8". Or "auto" to scan port names to find Klondike. </param>
    Public Sub New(port As String)
        MyClass.New(New CommunicationSettings() With {.PortName = port}, New YukonSerialPortFactory())
    End Sub

    Public Sub New(settings As CommunicationSettings, factory As ISerialPortFactory)
        MyClass.New(New SerialPortProvider(settings, New YukonSerialPortScanner(New SerialPortEnumerator(), factory), factory))
    End Sub

    ''' <summary>
    ''' The length prefix is six ASCII hex digits; for example, a 23-character payload is sent as
    ''' 000017 followed by the text.
    ''' </summary>
    Private Const PrefixSize As Integer = 6

    Private Shared ReadOnly _log As Obdedex.LogWrapper.Logger = New Obdedex.LogWrapper.Logger(GetType(YukonSerialPacketsTransporter).FullName)
    ''' <summary>
    ''' Reads an exact byte count from the stream, can be cancelled, and raises ProgressChanged.
    ''' </summary>
    Private ReadOnly _chunkReader As IReadChunks
    Private ReadOnly _provider As ISerialPortProvider
    ''' <summary>
    ''' Nothing while closed; Open sets this together with _stream, and Close clears both.
    ''' </summary>
    Private _serialPort As ISerialPort
    Private _stream As Stream
    ''' <summary>
    ''' Set true only after a successful Open, and cleared by Close and Dispose.
    ''' </summary>
    Private _isSocketOpen As Boolean
    ReadOnly Property IsSocketOpen As Boolean Implements ITransportSizedPackets.IsSocketOpen
        Get
            Return _isSocketOpen
        End Get
    End Property

    Public Event ProgressChanged As EventHandler(Of ProgressChangedEventArgs) Implements IReportProgress.ProgressChanged

    Public Sub New(provider As ISerialPortProvider)
        Me._provider = provider
        Me._chunkReader = New FixSizeChunkedStreamReader()
        _isSocketOpen = False
    End Sub

    Public Sub Open() Implements ITransportSizedPackets.Open
        ' Reopening closes the previous port first so its stream is released.
        If Me._serialPort IsNot Nothing Then
            Close()
        End If


        Try
            Me._serialPort = _provider.GetSerialPort()
            _serialPort.Open()
            _stream = _serialPort.BaseStream
            _isSocketOpen = True
        Catch e As AggregateException When TypeOf e.InnerException Is DirectoryNotFoundException
            _log.Log(LogLevel.Error, GetHashCode() & "::No supported serial device found")
            Throw New TimeoutException()
        End Try
    End Sub

    Public Sub Close() Implements ITransportSizedPackets.Close
        ' The stream is disposed only while the port is still open. The port is closed whenever it
        ' exists, and both references are cleared so Open starts fresh.
        If Me._stream IsNot Nothing AndAlso Me._serialPort IsNot Nothing AndAlso Me._serialPort.IsOpen Then
            _stream.Dispose()
        End If

        If Me._serialPort IsNot Nothing Then
            _serialPort.Close()
        End If
        _isSocketOpen = False
        Me._stream = Nothing
        Me._serialPort = Nothing
    End Sub

    Sub SendPacket(text As String) Implements ITransportSizedPackets.SendPacket
        Try
            TrySendPacket(text)
        Catch ex As Exception
            _log.Info("Exception cuahgt, will close Stream silently.", ex)
            Close()
            Throw
        End Try
    End Sub

    Private Sub TrySendPacket(text As String)
        Dim length As Integer = text.Length
        Dim totalLength As Integer = PrefixSize + length 'prefix and payload length
        ' The buffer holds the prefix plus the payload; for example, text "ABC" gives prefix
        ' 000003 and 9 bytes in total.
        Dim data As Byte() = New Byte(totalLength - 1) {}
        ' X6 pads the length to at least six uppercase hex digits with leading zeros.
        Dim prefix As String = length.ToString("X6", CultureInfo.InvariantCulture)
        'put prefix, than payload into array
        Array.Copy(System.Text.Encoding.ASCII.GetBytes(prefix), 0, data, 0, PrefixSize)
        ' ASCII encoding gives one byte per character, so copying length bytes copies the whole
        ' payload.
        Array.Copy(System.Text.Encoding.ASCII.GetBytes(text), 0, data, PrefixSize, length)
        _stream.Write(data, 0, totalLength)
        ' Each send blocks the calling thread for half a second after writing.
        Thread.Sleep(500)
    End Sub

    Public Sub Cancel() Implements ITransportSizedPackets.Cancel
        ' Passes cancellation to the chunk reader only; the port stays open.
        Me._chunkReader.Cancel()
    End Sub

    Function ReceivePacket() As String Implements ITransportSizedPackets.ReceivePacket
        Dim prefix = ReadPrefix()
        ' An unparsable prefix closes the port and surfaces as IOException.
        Dim payloadLength = TryToParseAndCheckPayloadLength(prefix)
        Return ReadPayload(payloadLength)
    End Function

    Private Function ReadPrefix() As String
        Dim readBuffer = TryReadNumberOfBytes(PrefixSize)
        Return System.Text.Encoding.ASCII.GetString(readBuffer)
    End Function

    Private Function TryReadNumberOfBytes(ByVal count As Integer) As Byte()
        ' This preallocated buffer is replaced by the reader's result.
        Dim readBuffer(count - 1) As Byte
        Try
            readBuffer = Me._chunkReader.Read(_stream, count)
        Catch e As ObjectDisposedException
            Close()
            Throw New IOException("Exception occurred during Read", e)
        Catch ex As Exception
            _log.Info("Exception caught, will close Stream silently.", ex)
            Close()
            Throw New WrappedSocketException("Exception occurred during Read", SocketError.ConnectionAborted, ex)
        End Try
        Return readBuffer
    End Function

    Private Function TryToParseAndCheckPayloadLength(ByVal prefix As String) As Integer
        Try
            Return ParseAndCheckPayloadLength(prefix)
        Catch e As PacketSizeParseException
            Close()
            Throw New IOException("Exception occurred during Read", e)
        End Try
    End Function

    ''' <summary>
    ''' The largest value six hex digits can hold, FFFFFF.
    ''' </summary>
    Const MaxPayloadSize = 16777215

    Private Shared Function ParseAndCheckPayloadLength(ByVal prefix As String) As Integer
        Dim length As Integer = 0
        ' HexNumber accepts digits without a 0x prefix and allows surrounding white space; for
        ' example, "00001A" parses to 26.
        If Integer.TryParse(prefix, NumberStyles.HexNumber, CultureInfo.InvariantCulture, length) = False Then
            Throw New PacketSizeParseException("Could not determine packet size from prefix: " & prefix)
        End If
        If length > MaxPayloadSize Then
            Throw New PacketSizeOutOfRangeException("Reported packet size was out of range: " & length)
        End If
        Return length
    End Function

    Private Function ReadPayload(ByVal payloadLength As Integer) As String
        Dim payload As String = ""
        Try
            ' The handler is attached only for the payload, so progress covers payload bytes and
            ' not the prefix; Finally detaches it even when the read throws.
            AttachToProgressChangedEvent()
            Dim payloadBytes = TryReadNumberOfBytes(payloadLength)
            payload = System.Text.Encoding.ASCII.GetString(payloadBytes)
        Finally
            DettachFromProgressChangedEvent()
        End Try
        Return payload
    End Function

    Private Sub AttachToProgressChangedEvent()
        AddHandler Me._chunkReader.ProgressChanged, AddressOf OnFixSizeChunkedStreamReaderProgressChanged
    End Sub
    Private Sub DettachFromProgressChangedEvent()
        RemoveHandler Me._chunkReader.ProgressChanged, AddressOf OnFixSizeChunkedStreamReaderProgressChanged
    End Sub

    ''' <summary>
    ''' Re-raises with the chunk reader as sender.
    ''' </summary>
    Private Sub OnFixSizeChunkedStreamReaderProgressChanged(sender As Object, e As ProgressChangedEventArgs)
        RaiseEvent ProgressChanged(sender, e)
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Private Sub Dispose(disposing As Boolean)
        ' Only the disposing path releases anything: it disposes the stream and closes the port if
        ' still open. Unlike Close, it keeps both references.
        If Not disposedValue Then
            If disposing Then
                If Me._stream IsNot Nothing AndAlso Me._serialPort IsNot Nothing AndAlso Me._serialPort.IsOpen Then
                    _stream.Dispose()
                    _serialPort.Close()
                End If
                _isSocketOpen = False
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
