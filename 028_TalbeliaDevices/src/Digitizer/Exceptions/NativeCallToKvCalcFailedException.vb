' Defines a serializable error for a failed native call to KvCalc. It extends LoggingException
' directly, outside the DigitizerException hierarchy. Each constructor passes its arguments to the
' base unchanged.
Imports Obdedex.Base

Namespace Digitizer.Exceptions
    <Serializable()>
    Public Class NativeCallToKvCalcFailedException
        Inherits LoggingException


        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub


        ''' <summary>
        ''' Restores a serialized instance; the class itself adds no fields to store.
        ''' </summary>
        Public Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub


    End Class
End Namespace
