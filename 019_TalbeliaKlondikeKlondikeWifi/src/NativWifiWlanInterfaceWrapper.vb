' Adapts one native WLAN interface and performs the actual join. Connect takes the first visible
' network whose SSID contains the given text and builds a WPA2-PSK profile XML for it. It
' registers that profile only if no profile of the same name exists, then connects by profile
' name. It then polls the state until the adapter reports Connected, a cancel arrives or an
' 8-second limit runs out. Cancel only raises a flag that the polling loop reads, and Connect
' clears that flag when it finishes. A scan blocks for three seconds so the native scan can
' complete.
Imports System.Diagnostics.CodeAnalysis
Imports System.Threading
Imports Obdedex.LogWrapper
Imports Talbelia.Klondike.KlondikeWifi.Contracts

<ExcludeFromCodeCoverage>
Public Class NativWifiWlanInterfaceWrapper
    Implements IAmANativWifiInterface

    ''' <summary>
    ''' Milliseconds WaitForWifiJoin waits for Connected before it returns without an error.
    ''' </summary>
    Const ConnectionTimeout As Integer = 8000

    Private Shared ReadOnly Log As New Logger(GetType(NativWifiWlanInterfaceWrapper).FullName)
    Private _wifiInterface As NativeWifi.WlanClient.WlanInterface
    ''' <summary>
    ''' Cancel sets this and WaitForWifiJoin reads it. If it is set before Connect starts, that join
    ''' skips waiting; Connect's Finally resets it either way.
    ''' </summary>
    Private _cancelIsPending As Boolean

    <CLSCompliant(False)>
    Public Sub New(ByVal wifiInterface As NativeWifi.WlanClient.WlanInterface)
        _wifiInterface = wifiInterface
    End Sub

    Public ReadOnly Property InterfaceState As KlondikeWifiInterfaceState Implements IAmANativWifiInterface.InterfaceState
        Get
            Return KlondikeWifiInterfaceStateMap.Default(_wifiInterface.InterfaceState)
        End Get
    End Property

    Public ReadOnly Property CurrentSSID As String Implements IAmANativWifiInterface.CurrentSSID
        Get
            ' Returns the profile name of the current connection, not the raw SSID. Profiles
            ' created by BuildProfile are named after the SSID, and WifiConnection's prefix check
            ' relies on that.
            Return _wifiInterface.CurrentConnection.profileName
        End Get
    End Property

    Public Sub Cancel() Implements IAmANativWifiInterface.Cancel
        ' Only raises the flag; the native connect request already issued is not withdrawn.
        _cancelIsPending = True
    End Sub
    Public Function ScanAvailableNetworks() As List(Of String) Implements IAmANativWifiInterface.ScanAvailableNetworks
        Log.Log(LogLevel.Trace, "Enter")
        ' Scan only starts a native scan. The fixed 3000 ms sleep gives it time to finish before
        ' the list is read, so every call blocks at least three seconds.
        _wifiInterface.Scan()
        Thread.Sleep(3000)

        ' Entries are returned without removing repeats; AvailableKlondikeWifisCount counts
        ' repeated SSIDs once.
        Dim networks = _wifiInterface.GetAvailableNetworkList(NativeWifi.Wlan.WlanGetAvailableNetworkFlags.IncludeAllAdhocProfiles)

        Dim result As New List(Of String)
        For Each network In networks
            result.Add(ConvertToString(network.dot11Ssid))
        Next
        Return result
    End Function

    Public Sub Connect(ByVal ssid As String, ByVal password As String) Implements IAmANativWifiInterface.Connect
        Log.Log(LogLevel.Trace, "Enter")

        ' The ssid argument is matched as a substring, and the first matching network in native
        ' list order is used.
        Dim targetNetwork = GetTargetNetwork(ssid)

        Dim profileString As String = BuildProfile(targetNetwork, password)

        Try
            ' The handler only logs; the Finally block detaches it so repeated joins do not stack
            ' subscriptions.
            AddHandler _wifiInterface.WlanConnectionNotification, AddressOf OnConnectionNotification
            ' If a profile with that name already exists, it is left as it is and the password
            ' argument is not written.
            If (Not CheckIfProfileForTargetNetworkExists(targetNetwork)) Then
                Log.Log(LogLevel.Debug, "Adding profile for unknown target network")
                ' The User flag stores the profile for the current user; True allows replacing a
                ' profile of the same name.
                _wifiInterface.SetProfile(NativeWifi.Wlan.WlanProfileFlags.User, profileString.ToString(), True)
            End If
            ' Profile mode joins by profile name. Passing the SSID works because BuildProfile
            ' names the profile after the SSID.
            _wifiInterface.Connect(NativeWifi.Wlan.WlanConnectionMode.Profile, NativeWifi.Wlan.Dot11BssType.Any, ConvertToString(targetNetwork.dot11Ssid))

            ' Returns on Connected, on cancel or on timeout without saying which; callers read
            ' InterfaceState afterwards.
            WaitForWifiJoin()
        Catch ex As Exception
            Throw
        Finally
            ' Clearing here keeps a cancel raised during this join from carrying into the next
            ' one.
            _cancelIsPending = False
            RemoveHandler _wifiInterface.WlanConnectionNotification, AddressOf OnConnectionNotification
        End Try
    End Sub

    Private Sub OnConnectionNotification(ByVal notifyData As NativeWifi.Wlan.WlanNotificationData, ByVal connectionNotifyData As NativeWifi.Wlan.WlanConnectionNotificationData)
        Log.Log(LogLevel.Info, $"Wifi Connection State Changed: {_wifiInterface.InterfaceState.ToString()}")
    End Sub

    Private Function CheckIfProfileForTargetNetworkExists(ByVal targetNetwork As NativeWifi.Wlan.WlanAvailableNetwork) As Boolean
        Dim profileExists As Boolean = False
        Dim profiles As NativeWifi.Wlan.WlanProfileInfo() = _wifiInterface.GetProfiles()
        For Each profile As NativeWifi.Wlan.WlanProfileInfo In profiles
            ' Compares profile names only; SSID and security settings of an existing profile are
            ' not checked.
            If profile.profileName = targetNetwork.profileName Then
                profileExists = True
                Exit For
            End If
        Next
        Return profileExists
    End Function

    Private Function GetTargetNetwork(ByVal ssidPrefix As String) As NativeWifi.Wlan.WlanAvailableNetwork
        Dim networks = _wifiInterface.GetAvailableNetworkList(NativeWifi.Wlan.WlanGetAvailableNetworkFlags.IncludeAllAdhocProfiles)
        Dim targets As New List(Of NativeWifi.Wlan.WlanAvailableNetwork)
        For Each network In networks
            Dim currentSsid = ConvertToString(network.dot11Ssid)
            If currentSsid.Contains(ssidPrefix) Then
                targets.Add(network)
                Log.Log(LogLevel.Debug, "Found SSID Match: " + currentSsid + " / Available Profile Name: " + network.profileName)
            End If
        Next
        ' Only the first match is returned; later matches are logged and otherwise ignored.
        Return targets.FirstOrDefault()
    End Function

    Private Function BuildProfile(ByVal targetNetwork As NativeWifi.Wlan.WlanAvailableNetwork, ByVal password As String) As String
        Dim ssid As String = ConvertToString(targetNetwork.dot11Ssid)
        ' BitConverter writes bytes as dash-separated hex pairs. For example, bytes 0x4B 0x4C give
        ' "4B-4C", which Replace turns into "4B4C" for the hex element. Only SSIDLength bytes are
        ' read.
        Dim ssidHex As String = BitConverter.ToString(targetNetwork.dot11Ssid.SSID, 0, CInt(targetNetwork.dot11Ssid.SSIDLength))
        ssidHex = ssidHex.Replace("-", "")

        ' The name and SSID elements (hex and text) identify the network. ESS with manual mode
        ' keeps Windows from joining it automatically, and MSM declares WPA2PSK with a plain
        ' passphrase as keyMaterial. The cipher is TKIP only when the network's default cipher is
        ' TKIP, otherwise AES. MacRandomization lives in the v3 schema namespace and turns off
        ' random MAC addresses for this profile.
        Dim profile As XDocument = New XDocument(
            New XDeclaration("1.0", Nothing, Nothing),
            New XElement(XName.Get("WLANProfile", "http://www.microsoft.com/networking/WLAN/profile/v1"),
                New XAttribute(XName.Get("xmlns", ""), "http://www.microsoft.com/networking/WLAN/profile/v1"),
                New XElement(XName.Get("name", "http://www.microsoft.com/networking/WLAN/profile/v1"), ssid),
                New XElement(XName.Get("SSIDConfig", "http://www.microsoft.com/networking/WLAN/profile/v1"),
                    New XElement(XName.Get("SSID", "http://www.microsoft.com/networking/WLAN/profile/v1"),
                        New XElement(XName.Get("hex", "http://www.microsoft.com/networking/WLAN/profile/v1"), ssidHex),
                        New XElement(XName.Get("name", "http://www.microsoft.com/networking/WLAN/profile/v1"), ssid))
                ),
                New XElement(XName.Get("connectionType", "http://www.microsoft.com/networking/WLAN/profile/v1"), "ESS"),
                New XElement(XName.Get("connectionMode", "http://www.microsoft.com/networking/WLAN/profile/v1"), "manual"),
                New XElement(XName.Get("MSM", "http://www.microsoft.com/networking/WLAN/profile/v1"),
                    New XElement(XName.Get("security", "http://www.microsoft.com/networking/WLAN/profile/v1"),
                        New XElement(XName.Get("authEncryption", "http://www.microsoft.com/networking/WLAN/profile/v1"),
                            New XElement(XName.Get("authentication", "http://www.microsoft.com/networking/WLAN/profile/v1"), "WPA2PSK"),
                            New XElement(XName.Get("encryption", "http://www.microsoft.com/networking/WLAN/profile/v1"), If(targetNetwork.dot11DefaultCipherAlgorithm = NativeWifi.Wlan.Dot11CipherAlgorithm.TKIP, "TKIP", "AES")),
                            New XElement(XName.Get("useOneX", "http://www.microsoft.com/networking/WLAN/profile/v1"), "false")
                        ),
                        New XElement(XName.Get("sharedKey", "http://www.microsoft.com/networking/WLAN/profile/v1"),
                            New XElement(XName.Get("keyType", "http://www.microsoft.com/networking/WLAN/profile/v1"), "passPhrase"),
                            New XElement(XName.Get("protected", "http://www.microsoft.com/networking/WLAN/profile/v1"), "false"),
                            New XElement(XName.Get("keyMaterial", "http://www.microsoft.com/networking/WLAN/profile/v1"), password)
                        )
                    )
                ),
                New XElement(XName.Get("MacRandomization", "http://www.microsoft.com/networking/WLAN/profile/v3"),
                    New XAttribute(XName.Get("xmlns", ""), "http://www.microsoft.com/networking/WLAN/profile/v3"),
                    New XElement(XName.Get("enableRandomization", "http://www.microsoft.com/networking/WLAN/profile/v3"), "false"))
            )
        )
        ' XDocument.ToString leaves out the XML declaration, so SetProfile gets only the element
        ' tree.
        Return profile.ToString()
    End Function

    Private Function ConvertToString(ByVal ssid As NativeWifi.Wlan.Dot11Ssid) As String
        ' Reads only SSIDLength bytes of the fixed-size SSID array, decoded as UTF-8.
        Return System.Text.Encoding.UTF8.GetString(ssid.SSID, 0, CInt(ssid.SSIDLength))
    End Function

    Private Sub WaitForWifiJoin()
        If _cancelIsPending Then
            Return
        End If
        Dim timeOut = ConnectionTimeout
        Log.Log(LogLevel.Debug, "Awaiting wifi connection...")
        ' Reads the native state directly. Each pass sleeps 100 ms and subtracts 100, so 8000
        ' allows at most 80 passes, about eight seconds.
        While _wifiInterface.InterfaceState <> NativeWifi.Wlan.WlanInterfaceState.Connected AndAlso Not _cancelIsPending AndAlso timeOut > 0
            Thread.Sleep(100)
            timeOut -= 100
        End While

    End Sub

    Private disposedValue As Boolean

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                ' Detaches the handler in case Dispose runs during a Connect. The native interface
                ' is only released, not disposed; its WlanClient is disposed by
                ' NativWifiWlanClientWrapper.
                RemoveHandler _wifiInterface.WlanConnectionNotification, AddressOf OnConnectionNotification
                _wifiInterface = Nothing
            End If
        End If
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dieser Code wird hinzugefügt, um das Dispose-Muster richtig zu implementieren.
        Dispose(disposing:=True)
    End Sub
End Class
