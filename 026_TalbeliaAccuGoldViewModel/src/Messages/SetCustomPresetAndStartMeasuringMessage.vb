' Requests measuring with a custom preset, identified by the read-only preset file path it
' carries.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class SetCustomPresetAndStartMeasuringMessage : Inherits MessageBase

    Public ReadOnly Property PresetFilePath As String

    Public Sub New(presetFilePath As String)
        Me.PresetFilePath = presetFilePath
    End Sub

End Class
End Namespace
