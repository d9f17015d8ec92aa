' Design-time measurement view model that gives the base class a viewing profile collection loaded
' from a newly created profile store.
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Main

Namespace DesignTime
Public Class MeasurementMainViewModel
    Inherits Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Main.MeasurementMainViewModel
    Public Sub New(settingsWrapper as SettingsWrapper)

        MyBase.New(settingsWrapper, ViewingProfileCollectionViewModel.LoadFromProfileStore(New MeasureProfileStore()))
    End Sub
End Class
End Namespace
