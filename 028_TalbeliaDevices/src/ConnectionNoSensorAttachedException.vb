' A connection exception whose ErrorDescription is always set to one localized resource text. This
' happens in each constructor, whatever message or inner exception is given.
Imports System.Runtime.Serialization

<Serializable()>
Public Class ConnectionNoSensorAttachedException
    Inherits ConnectionException

    Private Shared ReadOnly ErrorText As String = My.Resources.DeviceStrings.ErrorNoSensorAttached

    Public Sub New()
        MyBase.New()
        Me.ErrorDescription = ErrorText
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
        Me.ErrorDescription = ErrorText
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
        Me.ErrorDescription = ErrorText
    End Sub

#If SILVERLIGHT = False Then
    ''' <summary>
    ''' This constructor is only compiled when SILVERLIGHT is false. It still sets the description
    ''' after the base class restores its state.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        Me.ErrorDescription = ErrorText
    End Sub
#End If
End Class
