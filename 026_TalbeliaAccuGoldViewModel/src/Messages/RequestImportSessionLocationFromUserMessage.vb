' Asks for a session import location; a recipient invokes Callback with the chosen location
' string.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class RequestImportSessionLocationFromUserMessage : Inherits MessageBase
    Public ReadOnly Property Callback As Action(Of String)


    Public Sub New(callback As Action(Of String))
        Me.Callback = callback
    End Sub

End Class
End Namespace
