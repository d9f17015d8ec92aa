Imports System.IO
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions

Namespace Global.Talbelia.Yukon.YukonProtocol

    ''' <summary>
    ''' Reads exactly the requested number of bytes from a stream, in blocks, reporting the share
    ''' read so far (0 to 1) after each block. Cancel ends a running read with
    ''' CommandCanceledException.
    ''' </summary>
    Public Class FixSizeChunkedStreamReader
        Implements IReadChunks

        Private Const BlockSize As Integer = 4096

        Private _isCanceled As Boolean

        Public Event ProgressChanged As EventHandler(Of ProgressChangedEventArgs) Implements IReportProgress.ProgressChanged

        Public Sub Cancel() Implements ICanBeCanceled.Cancel
            _isCanceled = True
        End Sub

        ''' <summary>
        ''' A stream that ends before totalMessageSize bytes throws IOException.
        ''' </summary>
        Public Function Read(input As Stream, totalMessageSize As Integer) As Byte() Implements IReadChunks.Read
            _isCanceled = False
            Dim buffer(totalMessageSize - 1) As Byte
            Dim offset As Integer = 0
            While offset < totalMessageSize
                If _isCanceled Then Throw New CommandCanceledException("Reading was canceled")
                Dim count = input.Read(buffer, offset, Math.Min(BlockSize, totalMessageSize - offset))
                If count <= 0 Then Throw New IOException("The connection was closed after " & offset & " of " & totalMessageSize & " bytes")
                offset += count
                RaiseEvent ProgressChanged(Me, New ProgressChangedEventArgs(offset / totalMessageSize))
            End While
            Return buffer
        End Function

    End Class

End Namespace
