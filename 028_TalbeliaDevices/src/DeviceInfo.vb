' Identifies a device by its USB serial, which is also its only data-contract member, exposed
' under the name Serial. Two instances are equal exactly when their serials match, and the hash
' comes from that same serial, so equal instances hash alike.
Imports Obdedex.MeasurementFramework.Device
Imports System.Runtime.Serialization

<DataContract(Name:="DeviceConcreteInformation", Namespace:="http://ns.obdedex.de/MMF/")>
<KnownType(GetType(DeviceInfo))>
Public Class DeviceInfo
    Inherits DeviceConcreteInformation
    Implements IDeviceConcreteInformationSerial

    <DataMember(Name:="Serial")>
    Private ReadOnly _usbSerial As String

    Public ReadOnly Property Serial As String Implements IDeviceConcreteInformationSerial.Serial
        Get
            Return _usbSerial
        End Get
    End Property

    Public Sub New(usbSerial As String)
        ' Rejecting a null or empty serial here means GetHashCode never dereferences null.
        If String.IsNullOrEmpty(usbSerial) Then
            Throw New ArgumentException("usbSerial")
        End If

        _usbSerial = usbSerial
    End Sub

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim other = TryCast(obj, DeviceInfo)
        If other IsNot Nothing AndAlso other.Serial = Serial Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return _usbSerial.GetHashCode()
    End Function
End Class
