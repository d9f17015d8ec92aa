' Abstraction over a native WLAN client that exposes its adapters and passes a cancel on to them.
Namespace Contracts
    Public Interface IAmANativWlanClient
        Inherits IDisposable
        ReadOnly Property Interfaces As IReadOnlyCollection(Of IAmANativWifiInterface)
        Sub Cancel()
    End Interface

End Namespace
