' Holds the SSID prefixes that identify the device's networks, the wifi password and the device's
' IP address, each stored exactly as passed, with no validation.
Imports System.Net

Public Class WifiConnectionInfo
    Public Sub New(ByVal ssidPrefixes As IEnumerable(Of String), ByVal password As String, ByVal klondikeIPAddress As IPAddress)
        ' The prefix sequence is kept by reference, not copied.
        _SsidPrefixes = ssidPrefixes
        _Password = password
        _KlondikeIPAddress = klondikeIPAddress
    End Sub

    Public ReadOnly Property SsidPrefixes As IEnumerable(Of String)
        Get
            Return _SsidPrefixes
        End Get
    End Property
    Private _SsidPrefixes As IEnumerable(Of String)

    Public Sub New(ByVal ssidPrefix As String, ByVal password As String, ByVal klondikeIPAddress As IPAddress)
        ' Wraps the single prefix in a one-element array, so both constructors store a prefix
        ' sequence.
        Me.New(New String() {ssidPrefix}, password, klondikeIPAddress)
    End Sub

    Public ReadOnly Property Password As String
        Get
            Return _Password
        End Get
    End Property
    Private _Password As String

    Public ReadOnly Property KlondikeIPAddress As IPAddress
        Get
            Return _KlondikeIPAddress
        End Get
    End Property
    Private _KlondikeIPAddress As IPAddress
End Class
