' Defines a connection exception for running out of memory. Every constructor, including the
' deserialization one, sets ErrorDescription to the no-memory resource text.
Imports System.Runtime.Serialization
<Serializable()> Public Class ConnectionOutOfMemoryException
    Inherits ConnectionException
    Public Sub New()
        MyBase.New()
        ' Unlike the cached texts in sibling exceptions, the resource is looked up on each
        ' construction.
        ErrorDescription = My.Resources.DeviceStrings.ErrorTextNoMemory
    End Sub
    Public Sub New(message As String)
        MyBase.New(message)
        ErrorDescription = My.Resources.DeviceStrings.ErrorTextNoMemory
    End Sub
    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
        ErrorDescription = My.Resources.DeviceStrings.ErrorTextNoMemory
    End Sub
    ''' <summary>
    ''' Assigned after base deserialization, so the resource text is what the instance keeps.
    ''' </summary>
    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
        ErrorDescription = My.Resources.DeviceStrings.ErrorTextNoMemory
    End Sub
End Class
