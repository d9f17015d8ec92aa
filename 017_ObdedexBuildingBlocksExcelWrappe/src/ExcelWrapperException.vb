''' <summary>
''' Exception for failures inside this Excel wrapper, such as a nonzero HRESULT while fetching a
''' running COM object; its constructors only forward to Exception's, serialization included.
''' </summary>
<Serializable>
Public Class ExcelWrapperException
    Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
