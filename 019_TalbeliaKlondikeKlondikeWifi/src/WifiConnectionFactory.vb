''' <summary>
''' Returns a fresh WifiConnection through the IAmAKlondikeWifi interface on every Create call.
''' </summary>
Public Class WifiConnectionFactory
    Implements Contracts.ICreateAWifiConnection

    Public Function Create() As Contracts.IAmAKlondikeWifi Implements Contracts.ICreateAWifiConnection.Create
        Return New WifiConnection
    End Function
End Class
