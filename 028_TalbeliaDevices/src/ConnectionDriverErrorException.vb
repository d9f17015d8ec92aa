' Defines a connection exception for driver errors. Every constructor, including the
' deserialization one, sets ErrorDescription to the driver-error resource text.
Imports System.Runtime.Serialization
<Serializable> Public Class ConnectionDriverErrorException
    Inherits ConnectionException

    ''' <summary>
    ''' Read once per type and shared by all instances.
    ''' </summary>
    Private Shared _errorText As String = My.Resources.DeviceStrings.ErrorTextDriverError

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
