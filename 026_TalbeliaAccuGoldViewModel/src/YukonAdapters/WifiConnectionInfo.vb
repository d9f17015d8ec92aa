' Holds the network details needed to reach a device over Wi-Fi: accepted SSID prefixes, a
' password and the device's IP address.
Imports System.Net

Namespace YukonAdapters
Public Class WifiConnectionInfo

    Public ReadOnly Property SsidPrefixes As IEnumerable(Of String)
    Public ReadOnly Property Password As String
    Public ReadOnly Property IPAddress As IPAddress

    Public Sub New(ByVal ssidPrefixes As IEnumerable(Of String), ByVal password As String, ByVal ipAddress As IPAddress)
        Me.SsidPrefixes = ssidPrefixes
        Me.Password = password
        Me.IPAddress = ipAddress
    End Sub

    ''' <summary>
    ''' Wraps a single prefix in a one-element array, so SsidPrefixes is always a sequence.
    ''' </summary>
    Public Sub New(ByVal ssidPrefix As String, ByVal password As String, ByVal ipAddress As IPAddress)
        Me.New(New String() {ssidPrefix}, password, ipAddress)
    End Sub

End Class
End Namespace
