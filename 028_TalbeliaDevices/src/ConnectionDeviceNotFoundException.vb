' Defines a connection exception for a device that cannot be found.
Imports System.Runtime.Serialization
<Serializable()> Public Class ConnectionDeviceNotFoundException
    Inherits ConnectionException

    Public Sub New()
        MyBase.New()
        ' Only this parameterless constructor sets the device-not-found text. The other
        ' constructors leave ErrorDescription as the base constructors set it.
        ErrorDescription = My.Resources.DeviceStrings.ErrorTextDeviceNotFound
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
