' Wraps a native WLAN client and exposes each adapter as a NativWifiWlanInterfaceWrapper. The
' constructor builds the adapter list from the native client, and every read of Interfaces builds
' it again. Callers therefore see the adapters present at that moment, but they get new wrapper
' objects on each read. Cancel and Dispose act on whatever wrappers the list holds when they run.
Imports System.Diagnostics.CodeAnalysis
Imports Talbelia.Klondike.KlondikeWifi.Contracts

<ExcludeFromCodeCoverage>
Public Class NativWifiWlanClientWrapper
    Implements IAmANativWlanClient

    ''' <summary>
    ''' Refilled by UpdateInterfaces; the property returns a read-only view over this same list, not
    ''' a copy.
    ''' </summary>
    Private ReadOnly _interfaces As List(Of IAmANativWifiInterface)

    Private _client As NativeWifi.WlanClient
    Private _disposedValue As Boolean

    Public ReadOnly Property Interfaces As IReadOnlyCollection(Of IAmANativWifiInterface) Implements IAmANativWlanClient.Interfaces
        Get
            UpdateInterfaces()
            Return New ObjectModel.ReadOnlyCollection(Of IAmANativWifiInterface)(_interfaces)
        End Get
    End Property

    <CLSCompliant(False)>
    Public Sub New(ByVal client As NativeWifi.WlanClient)
        _client = client
        _interfaces = New List(Of IAmANativWifiInterface)()
        UpdateInterfaces()
    End Sub

    Public Sub Cancel() Implements IAmANativWlanClient.Cancel
        For Each interf In _interfaces
            interf.Cancel()
        Next
    End Sub

    Private Sub UpdateInterfaces()
        ' Clearing first stops the list from growing across rebuilds. After Dispose the client is
        ' Nothing, so the list stays empty.
        _interfaces.Clear()
        If _client IsNot Nothing Then
            For Each interf In _client.Interfaces
                _interfaces.Add(New NativWifiWlanInterfaceWrapper(interf))
            Next
        End If
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not _disposedValue Then
            If disposing Then
                For Each interf In _interfaces
                    interf.Dispose()
                Next
                _interfaces.Clear()
                Dim disposeTarget As IDisposable = _client
                If disposeTarget IsNot Nothing Then
                    disposeTarget.Dispose()
                End If
                _client = Nothing
            End If
        End If
        _disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dieser Code wird hinzugefügt, um das Dispose-Muster richtig zu implementieren.
        Dispose(disposing:=True)
    End Sub

End Class
