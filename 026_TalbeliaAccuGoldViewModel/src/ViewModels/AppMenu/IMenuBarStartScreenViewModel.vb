' State of the start-screen menu bar: a companion-mode flag and relay commands for manual
' settings, profile favorites, the profile library and quick start, with changes raised through
' INotifyPropertyChanged.
Imports System.ComponentModel
Imports GalaSoft.MvvmLight.CommandWpf

Namespace ViewModels.AppMenu
  Public Interface IMenuBarStartScreenViewModel
    Inherits INotifyPropertyChanged

    Property IsInCompanionMode As Boolean

#Region "Commands"

    ReadOnly Property ShowManualSettingsCommand As RelayCommand

    ReadOnly Property ShowProfileFavoritesCommand As RelayCommand

    ReadOnly Property ShowProfileLibraryCommand As RelayCommand

    ReadOnly Property QuickStartCommand As RelayCommand

#End Region

  End Interface
End Namespace
