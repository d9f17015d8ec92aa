' Defines a serializable error for digitizer factory failures. It extends LoggingException
' directly, not DigitizerException, so a catch for DigitizerException does not catch it. All
' constructors forward unchanged.
Imports Obdedex.Base

Namespace Digitizer.Exceptions

    <Serializable()>
    Public Class DigitizerFactoryException
        Inherits LoggingException


        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        ''' <summary>
        ''' Rebuilds the exception during deserialization; this class holds no state beyond what the
        ''' base restores.
        ''' </summary>
        Public Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class
End Namespace
