' Asks the user for a save location; carries a suggested file name and a callback that a recipient
' invokes with the chosen path string.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class GetSaveFileLocationFromUserMessage
    Inherits MessageBase
    Public ReadOnly Property DefaultFileName As String
    Public ReadOnly Property Callback As Action(Of String)

    Public Sub New(defaultFileName As String, callback As Action(Of String))
        Me.DefaultFileName = defaultFileName
        Me.Callback = callback
    End Sub
End Class
End Namespace
