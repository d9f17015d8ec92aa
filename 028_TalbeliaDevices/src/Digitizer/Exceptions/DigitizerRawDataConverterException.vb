' Defines a serializable error for raw-data conversion failures. Like the raw-container error, it
' extends LoggingException rather than DigitizerException. Each constructor forwards its arguments
' to LoggingException unchanged.
Imports Obdedex.Base


Namespace Digitizer.Exceptions


    <Serializable()>
    Public Class DigitizerRawDataConverterException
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
        ''' Restores a serialized instance; the class adds no fields of its own.
        ''' </summary>
        Public Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub


    End Class
End Namespace
