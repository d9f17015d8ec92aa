' Extends the main measurement view model for companion mode with a grid, an Excel link view model
' and a command that leaves the mode. The constructor hands the shared arguments to the base
' together with a new RawDataExporter. It then builds the GridViewModel on the base's
' MessengerInstance so the grid talks over the same messenger. Both child view models share the
' one profile menu view model.
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Main
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Wave
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session

Namespace ViewModels
Public Class CompanionViewModel
	Inherits MeasurementMainViewModel

	Private ReadOnly _gridViewModel As GridViewModel
	Private ReadOnly _exitCompanionModeCommand As RelayCommand
	Private _CompanionExcelLinkViewModel As CompanionExcelLinkViewModel

	Public ReadOnly Property ExitCompanionModeCommand As RelayCommand
		Get
			Return _exitCompanionModeCommand
		End Get
	End Property

	Public ReadOnly Property GridViewModel As GridViewModel
		Get
			Return _gridViewModel
		End Get
	End Property

	Public ReadOnly Property CompanionExcelLinkViewModel As CompanionExcelLinkViewModel
		Get
			Return _CompanionExcelLinkViewModel
		End Get
	End Property

	Public Sub New(bandwidthFilterViewModel As BandwidthFilterViewModel, clipboardWrapper As IWrapTheClipboard, settingsWrapper As SettingsWrapper, messenger As IMessenger,
				   viewingProfileCollectionViewModel As ViewingProfileCollectionViewModel, gridProfileMenuViewModel As ProfileMenuViewModel)
		MyBase.New(bandwidthFilterViewModel, clipboardWrapper, settingsWrapper, messenger, viewingProfileCollectionViewModel, New RawDataExporter())
		_gridViewModel = New GridViewModel(MyBase.MessengerInstance, settingsWrapper, gridProfileMenuViewModel)
		_CompanionExcelLinkViewModel = New CompanionExcelLinkViewModel(gridProfileMenuViewModel)
		_exitCompanionModeCommand = New RelayCommand(AddressOf OnExitCompanionMode)
	End Sub

	Private Sub OnExitCompanionMode()
		' Leaving only sends ToggleWindowCompanionModeMessage; whoever receives that message
		' switches the window.
		MessengerInstance.Send(Of ToggleWindowCompanionModeMessage)(New ToggleWindowCompanionModeMessage())
	End Sub

End Class
End Namespace
