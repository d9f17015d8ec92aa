' Device-level exception derived from LoggingException. Each constructor passes its arguments
' unchanged to the base, and the protected one is the serialization constructor used when
' deserializing.
Imports Obdedex.Base
Imports System.Runtime.Serialization

<Serializable>
Public Class DeviceException : Inherits LoggingException
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerExcpetion As Exception)
        MyBase.New(message, innerExcpetion)
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
