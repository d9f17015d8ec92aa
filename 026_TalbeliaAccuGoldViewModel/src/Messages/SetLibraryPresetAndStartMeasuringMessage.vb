' Requests measuring with a library preset, identified by the read-only PresetId string.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class SetLibraryPresetAndStartMeasuringMessage : Inherits MessageBase

    Public ReadOnly Property PresetId As String

    Public Sub New(presetId As String)
        Me.PresetId = presetId
    End Sub

End Class
End Namespace
