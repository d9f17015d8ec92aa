' Device dashboard item that exposes a list of additional info items and supports MVVM Light
' cleanup through ICleanup.
Imports GalaSoft.MvvmLight
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Additional

Namespace ViewModels.AppMenu
  Public Interface IDeviceDashboardDeviceViewModel
    Inherits ICleanup

    Property InfoItems As List(Of AdditionalInfoItem)

  End Interface
End Namespace
