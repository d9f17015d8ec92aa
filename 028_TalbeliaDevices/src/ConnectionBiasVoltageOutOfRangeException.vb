' Defines a connection exception whose ErrorDescription is the bias-voltage error text from the
' resource strings. Every constructor assigns it, including the deserialization constructor.
Imports System.Runtime.Serialization
<Serializable()> Public Class ConnectionBiasVoltageOutOfRangeException
    Inherits ConnectionException

    ''' <summary>
    ''' Read once, when the type is first used. All instances share that text.
    ''' </summary>
    Private Shared _errorText As String = My.Resources.DeviceStrings.ErrorTextIchBias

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
    ''' This runs after the base deserialization, so the instance carries the resource text.
    ''' </summary>
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
        ErrorDescription = _errorText
    End Sub
End Class
