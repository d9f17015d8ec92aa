' Factory contract whose Create returns an IAmAKlondikeWifi implementation.
Namespace Contracts
    Public Interface ICreateAWifiConnection
        Function Create() As IAmAKlondikeWifi
    End Interface
End Namespace
