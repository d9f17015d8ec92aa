' An exception for connection failures that always carries the same localized description. Every
' constructor, including the deserialization one, overwrites ErrorDescription with that text, so
' the text does not depend on the message a caller passes.
Imports System.Runtime.Serialization

<Serializable()>
Public Class ConnectionAuxMayOnlyBeUsedAloneException
    Inherits ConnectionException

    ''' <summary>
    ''' Read from the resources once, when the type is first used, and then shared by all instances.
    ''' </summary>
    Private Shared ReadOnly ErrorText As String = My.Resources.DeviceStrings.ErrorTextAuxMayOnlyBeUsedAlone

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
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        Me.ErrorDescription = ErrorText
    End Sub
#End If
End Class
