' Defines a serializable error for pinned-memory failures. Because it derives from
' DigitizerException, a handler for that base type also catches it. Each constructor forwards its
' arguments unchanged.
Imports Obdedex.Base

Namespace Digitizer.Exceptions


    <Serializable()>
    Public Class DigitizerPinnedMemoryException
        Inherits DigitizerException


        Sub New()
            MyBase.New()
        End Sub

        Sub New(message As String)
            MyBase.New(message)
        End Sub

        Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        ''' <summary>
        ''' Public serialization constructor that relies entirely on DigitizerException to restore
        ''' state.
        ''' </summary>
        Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub


    End Class
End Namespace
