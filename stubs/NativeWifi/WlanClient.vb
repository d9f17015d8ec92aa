' Stand-in for the ManagedWifi library (namespace NativeWifi), which wraps the Windows WLAN API
' (wlanapi.dll) and is not to be had here. It reports this machine's wireless network interfaces
' (those .NET lists as Wireless80211); it sees no networks and can join none.
Imports System.Net.NetworkInformation

''' <summary>
''' The WLAN client: lists the machine's wireless interfaces.
''' </summary>
Public Class WlanClient
    Implements IDisposable

    Public ReadOnly Property Interfaces As WlanInterface()
        Get
            Return NetworkInterface.GetAllNetworkInterfaces().
                Where(Function(adapter) adapter.NetworkInterfaceType = NetworkInterfaceType.Wireless80211).
                Select(Function(adapter) New WlanInterface(adapter)).ToArray()
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    Public Delegate Sub WlanConnectionNotificationEventHandler(notifyData As Wlan.WlanNotificationData, connNotifyData As Wlan.WlanConnectionNotificationData)

    ''' <summary>
    ''' One wireless interface of the machine.
    ''' </summary>
    Public Class WlanInterface
        Private ReadOnly _adapter As NetworkInterface

        Friend Sub New(adapter As NetworkInterface)
            _adapter = adapter
        End Sub

        Public Event WlanConnectionNotification As WlanConnectionNotificationEventHandler

        Public ReadOnly Property InterfaceState As Wlan.WlanInterfaceState
            Get
                Return If(_adapter.OperationalStatus = OperationalStatus.Up, Wlan.WlanInterfaceState.Connected, Wlan.WlanInterfaceState.Disconnected)
            End Get
        End Property

        ''' <summary>
        ''' The interface's name stands for the profile of its current connection.
        ''' </summary>
        Public ReadOnly Property CurrentConnection As Wlan.WlanConnectionAttributes
            Get
                Return New Wlan.WlanConnectionAttributes With {.profileName = If(InterfaceState = Wlan.WlanInterfaceState.Connected, _adapter.Name, "")}
            End Get
        End Property

        Public Sub Scan()
        End Sub

        Public Function GetAvailableNetworkList(flags As Wlan.WlanGetAvailableNetworkFlags) As Wlan.WlanAvailableNetwork()
            Return Array.Empty(Of Wlan.WlanAvailableNetwork)()
        End Function

        Public Function GetProfiles() As Wlan.WlanProfileInfo()
            Return Array.Empty(Of Wlan.WlanProfileInfo)()
        End Function

        Public Function SetProfile(flags As Wlan.WlanProfileFlags, profileXml As String, overwrite As Boolean) As Wlan.WlanReasonCode
            Throw New NotSupportedException("Joining a wireless network is not available on this machine.")
        End Function

        Public Sub Connect(connectionMode As Wlan.WlanConnectionMode, bssType As Wlan.Dot11BssType, profile As String)
            Throw New NotSupportedException("Joining a wireless network is not available on this machine.")
        End Sub
    End Class
End Class
