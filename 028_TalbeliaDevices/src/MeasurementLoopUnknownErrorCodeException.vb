' Exception type derived from MeasurementLoopException whose constructors forward to the base; the
' SerializationInfo constructor lets the serializable exception be rebuilt on deserialization.
Imports System.Runtime.Serialization

<Serializable()> _
Public Class MeasurementLoopUnknownErrorCodeException
    Inherits MeasurementLoopException

    Public Sub New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

End Class
