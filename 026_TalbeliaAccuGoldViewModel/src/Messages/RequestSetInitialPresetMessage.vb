' Plain class, not a MessageBase, carrying a read-only path to the initial preset.
Namespace Messages
Public Class RequestSetInitialPresetMessage
    Public ReadOnly Property InitialPresetPath As String

    Public Sub New(initialPresetPath As String)
        Me.InitialPresetPath = initialPresetPath
    End Sub

End Class
End Namespace
