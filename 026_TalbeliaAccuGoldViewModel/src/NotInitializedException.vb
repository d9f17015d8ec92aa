''' <summary>
''' Exception type with the four usual constructors: empty, message, message with inner exception,
''' and serialization. The Serializable attribute together with the protected constructor lets the
''' runtime restore instances from serialized data.
''' </summary>
<Serializable>
    Public Class NotInitializedException
        Inherits Exception
        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class
