' Stand-in for the ManagedWifi library (namespace NativeWifi): the WLAN API's enumerations and
' structures that the callers name.

''' <summary>
''' The WLAN API's types.
''' </summary>
Public NotInheritable Class Wlan

    Private Sub New()
    End Sub

    Public Enum WlanInterfaceState
        NotReady = 0
        Connected = 1
        AdHocNetworkFormed = 2
        Disconnecting = 3
        Disconnected = 4
        Associating = 5
        Discovering = 6
        Authenticating = 7
    End Enum

    <Flags>
    Public Enum WlanGetAvailableNetworkFlags
        IncludeAllAdhocProfiles = 1
        IncludeAllManualHiddenProfiles = 2
    End Enum

    <Flags>
    Public Enum WlanProfileFlags
        AllUser = 0
        GroupPolicy = 1
        User = 2
    End Enum

    Public Enum WlanConnectionMode
        Profile = 0
        TemporaryProfile
        DiscoverySecure
        DiscoveryUnsecure
        Auto
        Invalid
    End Enum

    Public Enum Dot11BssType
        Infrastructure = 1
        Independent = 2
        Any = 3
    End Enum

    Public Enum WlanReasonCode
        ''' <summary>
        ''' Only Success here; ManagedWifi's enum lists the WLAN API's many reason codes.
        ''' </summary>
        Success = 0
    End Enum

    Public Enum Dot11CipherAlgorithm
        TKIP = 2
        CCMP = 4
    End Enum

    Public Structure Dot11Ssid
        Public SSIDLength As UInteger
        Public SSID As Byte()
    End Structure

    Public Structure WlanAvailableNetwork
        Public profileName As String
        Public dot11Ssid As Dot11Ssid
        Public dot11DefaultCipherAlgorithm As Dot11CipherAlgorithm
    End Structure

    Public Structure WlanProfileInfo
        Public profileName As String
    End Structure

    Public Structure WlanConnectionAttributes
        Public profileName As String
    End Structure

    ''' <summary>
    ''' Empty here; in ManagedWifi it carries the notification's source, code, interface GUID and
    ''' data.
    ''' </summary>
    Public Structure WlanNotificationData
    End Structure

    Public Structure WlanConnectionNotificationData
        Public profileName As String
    End Structure

End Class
