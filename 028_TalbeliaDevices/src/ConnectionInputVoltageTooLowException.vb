' Defines a connection exception for a supply voltage that is too low. Every constructor,
' including the deserialization one, sets ErrorDescription to the low-voltage resource text.
Imports System.Runtime.Serialization
<Serializable()>
Public Class ConnectionInputVoltageTooLowException
    Inherits ConnectionException

    ''' <summary>
    ''' Loaded once when the type is first used and shared by all instances.
    ''' </summary>
    Private Shared _errorText As String = My.Resources.DeviceStrings.ErrorTextLowVoltage

    Public Sub New()
        MyBase.New()
        ErrorDescription = _errorText
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
        ErrorDescription = _errorText
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
        ErrorDescription = _errorText
    End Sub
    ''' <summary>
    ''' Assigned after base deserialization, so the resource text is what the instance keeps.
    ''' </summary>
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
        ErrorDescription = _errorText
    End Sub
End Class
