' Carries a MeasuringSettingsItem and a new title string. The constructor sets both once, and
' read-only auto-properties expose them without validating either.
Imports Talbelia.AccuGold.ViewModel.ViewModels
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages

    Public Class EditMeasuringSettingsSetTitleMessage
        Inherits MessageBase

        Public Sub New(item As MeasuringSettingsItem, newTitle As String)
            Me.Item = item
            Me.NewTitle = newTitle
        End Sub

        Public ReadOnly Property Item As MeasuringSettingsItem
        Public ReadOnly Property NewTitle As String
    End Class
End Namespace
