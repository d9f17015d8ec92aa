' Defines a connection exception raised when no trigger sensor is attached. Every constructor,
' including deserialization, sets ErrorDescription to the matching resource text.
Imports System.Runtime.Serialization
<Serializable()> Public Class ConnectionNoTriggerSensorAttachedException
    Inherits ConnectionException

    ''' <summary>
    ''' Read once per type and reused by every instance.
    ''' </summary>
    Private Shared ReadOnly ErrorText As String = My.Resources.DeviceStrings.ErrorTextNoTriggerSensorAttached

    Public Sub New()
        MyBase.New()
        ErrorDescription = ErrorText
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
        ErrorDescription = ErrorText
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
        ErrorDescription = ErrorText
    End Sub

    ''' <summary>
    ''' Runs after base deserialization, so the resource text is what the instance keeps.
    ''' </summary>
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
        ErrorDescription = ErrorText
    End Sub
End Class
