Imports System.Runtime.Serialization

Namespace Serializator
    ''' <summary>
    ''' Raised by TypeSerializer.ReadObject when neither the element's attributes nor the caller
    ''' supply a type; the protected constructor supports runtime serialization of the exception.
    ''' </summary>
    Friend Class TypeSerializerException
        Inherits Exception
        Public Sub New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, innerEx As Exception)
            MyBase.New(message, innerEx)
        End Sub

        Protected Sub New(serializationInfo As SerializationInfo, streamingContext As StreamingContext)
            MyBase.New(serializationInfo, streamingContext)
        End Sub
    End Class
End Namespace
