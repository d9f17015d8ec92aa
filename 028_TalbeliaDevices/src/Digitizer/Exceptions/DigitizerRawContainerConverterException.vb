' Defines a serializable error for raw-container conversion failures. It extends LoggingException
' directly, so handlers for DigitizerException do not catch it. Each constructor passes its
' arguments straight to the base.
Imports Obdedex.Base


Namespace Digitizer.Exceptions

    <Serializable()>
    Public Class DigitizerRawContainerConverterException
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
        ''' Used when deserializing; all state is restored by LoggingException.
        ''' </summary>
        Public Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub


    End Class
End Namespace
