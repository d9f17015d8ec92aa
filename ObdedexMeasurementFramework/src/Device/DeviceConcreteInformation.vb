Imports System.Runtime.Serialization

Namespace Device
    ''' <summary>
    ''' What tells one physical device from another (a serial number ...). Derived classes say how
    ''' two are compared.
    ''' </summary>
    <DataContract(Name:="DeviceConcreteInformationBase", Namespace:="http://ns.obdedex.de/MMF/")>
    Public MustInherit Class DeviceConcreteInformation
    End Class

    ''' <summary>
    ''' Device information that carries a serial number.
    ''' </summary>
    Public Interface IDeviceConcreteInformationSerial
        ReadOnly Property Serial As String
    End Interface
End Namespace
