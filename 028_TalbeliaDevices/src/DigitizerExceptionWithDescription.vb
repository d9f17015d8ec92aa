' Base exception that adds a settable ErrorDescription for user-facing text, empty by default,
' which subclasses fill in. Its constructors only forward to DigitizerException.
Imports System.Runtime.Serialization
Imports System.Security.Permissions
<Serializable()> Public Class DigitizerExceptionWithDescription
    Inherits DigitizerException

    ''' <summary>
    ''' The initializer runs in every constructor, including deserialization, so each instance
    ''' starts empty.
    ''' </summary>
    Public Property ErrorDescription As String = String.Empty

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    Public Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Writes only the base data. ErrorDescription is not serialized, so after deserialization it
    ''' holds whatever the subclass constructor assigns.
    ''' </summary>
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.SerializationFormatter)>
    Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub
End Class
