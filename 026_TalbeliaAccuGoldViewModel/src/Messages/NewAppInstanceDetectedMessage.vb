' Message that carries a string array of startup arguments, set in the constructor and read-only
' afterwards.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class NewAppInstanceDetectedMessage
    Inherits MessageBase
    Public ReadOnly Property StartupArguments As String()
    Public Sub New(startupArguments() As String)
        Me.StartupArguments = startupArguments
    End Sub
End Class
End Namespace
