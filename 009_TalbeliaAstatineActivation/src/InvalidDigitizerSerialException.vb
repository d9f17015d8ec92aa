Imports Obdedex.LogWrapper
Imports System.Runtime.Serialization
Imports System.Diagnostics.CodeAnalysis

''' <summary>
''' Thrown by GenerateComputerID, and so also by IsValidActivationKey, when the serial is not
''' exactly six digit characters.
''' </summary>
<ExcludeFromCodeCoverage>
<Serializable>
Public Class InvalidDigitizerSerialException
    Inherits Exception

    Public Sub New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    ''' <summary>
    ''' Deserialization constructor that lets this Serializable exception be rebuilt from stored or
    ''' transferred data.
    ''' </summary>
    Protected Sub New(serializationInfo As SerializationInfo, streamingContext As StreamingContext)
        MyBase.New(serializationInfo, streamingContext)
    End Sub

End Class
