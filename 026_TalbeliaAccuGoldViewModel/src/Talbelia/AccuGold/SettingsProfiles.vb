Namespace Global.Talbelia.AccuGold
''' <summary>
''' Declares no members; its namespace nests Talbelia.AccuGold again inside ViewModel.
''' </summary>
Friend Class SettingsProfiles
End Class
End Namespace
