' Exception for digitizer pinned-memory failures. It adds no data, and each constructor, including
' the deserialization constructor, only forwards to DigitizerException.
Imports System.Runtime.Serialization
<Serializable()>
Public Class DigitizerPinnedMemoryException
    Inherits DigitizerException
    Public Sub New()
        MyBase.New()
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
