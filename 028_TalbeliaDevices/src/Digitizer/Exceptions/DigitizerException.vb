' Serves as the serializable base for digitizer errors that extend LoggingException. Every
' constructor passes its arguments to LoggingException unchanged.
Imports Obdedex.Base

Imports System.Runtime.Serialization


Namespace Digitizer.Exceptions


    <Serializable()>
    Public Class DigitizerException
        Inherits LoggingException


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
        ''' Declared without an access modifier, this serialization constructor is Public, not
        ''' Protected as in the connection errors.
        ''' </summary>
        Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub


        ''' <summary>
        ''' Adds nothing to the serialized data. Any field added to this class must be written here
        ''' and read back in the constructor above.
        ''' </summary>
        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub


    End Class
End Namespace
