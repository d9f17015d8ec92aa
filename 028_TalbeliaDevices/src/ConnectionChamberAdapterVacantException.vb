' Defines a connection exception for a vacant chamber adapter. Every constructor, including the
' deserialization one, sets ErrorDescription to the matching resource text.
Imports System.Runtime.Serialization
<Serializable()> Public Class ConnectionChamberAdapterVacantException
    Inherits ConnectionException

    ''' <summary>
    ''' Read only once per type. Instances created later reuse this text rather than looking it up
    ''' again.
    ''' </summary>
    Private Shared ReadOnly ErrorText As String = My.Resources.DeviceStrings.ErrorTextChamberAdapterVacantException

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
    ''' Assigned after base deserialization, so the description comes from resources.
    ''' </summary>
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
        ErrorDescription = ErrorText
    End Sub
End Class
