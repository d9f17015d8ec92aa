''' <summary>
''' Exception type for device connection failures; every constructor passes its arguments unchanged
''' to DeviceException, and the protected serialization constructor lets this Serializable type be
''' rebuilt from serialized data.
''' </summary>
<System.Serializable()> _
Public Class DeviceConnectionException
    Inherits DeviceException
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerExcpetion As Exception)
        MyBase.New(message, innerExcpetion)
    End Sub

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
