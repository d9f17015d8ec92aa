''' <summary>
''' Declared in Talbelia.AccuGold.ViewModel, not Messages; it has no members.
''' </summary>
Public Class CloseConnectionManagementDialogMessage
End Class
