' Asks whether the current session is ready to record; a recipient answers by invoking Callback
' with True or False.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class QueryIsCurrentSessionReadyToRecord : Inherits MessageBase
    Public ReadOnly Property Callback As Action(Of Boolean)
    
    Public Sub New(callback As Action(Of Boolean))
        Me.Callback = callback
    End Sub
End Class
End Namespace
