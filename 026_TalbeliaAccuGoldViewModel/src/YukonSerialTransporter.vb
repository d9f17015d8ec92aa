Imports System
Imports Talbelia.Yukon.YukonProtocol
Imports Talbelia.Yukon.YukonProtocol.Contracts

''' <summary>
''' Puts the serial packet transport under the keep-alive transporter. All protocol handling lives
''' in the base class.
''' </summary>
Public Class YukonSerialTransporter
    Inherits VersionedMessageKeepConnectionAliveTransporter
    Implements IDisposable

    Private _disposedValue As Boolean ' To detect redundant calls


    ''' <param name="port">Port name to use for a connection eg. "COM8". Or "auto" to scan port names to find Klondike. </param>
    Public Sub New(ByVal port As String)
        ' The port name or "auto" is passed through to the packet transporter.
        MyBase.New(New YukonSerialPacketsTransporter(port))
    End Sub

    Public Sub New()
        ' This form scans for the device, the same as passing "auto".
        MyBase.New(New YukonSerialPacketsTransporter())
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' This only records that Dispose ran.
        If Not _disposedValue Then
            _disposedValue = True
        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
