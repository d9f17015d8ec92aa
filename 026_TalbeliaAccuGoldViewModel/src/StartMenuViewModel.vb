' Backs the start menu. Each menu entry is a RelayCommand that closes the menu by sending a
' CloseMenuMessage, then either sends a navigation message or runs the matching command of the
' injected menu-bar view model. Quick start, manual settings, profile favorites and presets take
' their enabled state from those menu-bar commands. The constructor wires the menu bar's
' CanExecuteChanged and PropertyChanged events so this view model re-raises them on its own
' commands and on IsInCompanionMode.
Option Strict On
Option Explicit On
Option Infer Off

Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels.AppMenu

Public Class StartMenuViewModel
    Inherits ViewModelBase

    'Bei aenderungen hier immer auch Resources/Help/Strings.de.resx und Strings.en.resx nicht vergessen zu aktualisieren
    Private Shared ReadOnly Log As Logger = New Logger(GetType(StartMenuViewModel).FullName)

    ''' <summary>
    ''' Holds companion mode and the four delegated commands. The constructor subscribes to its
    ''' events straight away, so it must not be Nothing.
    ''' </summary>
    Private ReadOnly _menuBarViewModel As IMenuBarStartScreenViewModel


#Region "Public Properties"
    ''' <summary>
    ''' Read from the menu bar on every get; change notification arrives only through
    ''' OnMenuBarViewModelPropertyChanged.
    ''' </summary>
    Public ReadOnly Property IsInCompanionMode As Boolean
        Get
            Return _menuBarViewModel.IsInCompanionMode
        End Get
    End Property

    Public ReadOnly Property CloseMenuCommand As RelayCommand
    Public ReadOnly Property QuickStartCommand As RelayCommand
    Public ReadOnly Property GotToManualSettingsCommand As RelayCommand
    Public ReadOnly Property GoToProfileFavoritesCommand As RelayCommand
    Public ReadOnly Property GoToPresetsCommand As RelayCommand
    Public ReadOnly Property GoToJournalCommand As RelayCommand
    Public ReadOnly Property GoToSettingsCommand As RelayCommand
    Public ReadOnly Property GoToConnectionCommand As RelayCommand
    Public ReadOnly Property OpenTalbeliaWebsiteCommand As RelayCommand


#End Region

#Region "Constructor and Destructor"

    Public Sub New(messenger As GalaSoft.MvvmLight.Messaging.IMessenger, menuBarViewModel As IMenuBarStartScreenViewModel)
        MyBase.New(messenger)
        _menuBarViewModel = menuBarViewModel
        ' Commands built without a CanExecute delegate (close, journal, connection, settings,
        ' website) are always enabled. The four built with one mirror a menu-bar command; for
        ' example, GoToPresetsCommand follows ShowProfileLibraryCommand.
        _CloseMenuCommand = New RelayCommand(AddressOf OnCloseMenu)
        _QuickStartCommand = New RelayCommand(AddressOf OnQuickStart, AddressOf CanExecuteQuickStart)
        _GotToManualSettingsCommand = New RelayCommand(AddressOf OnGoToManualSettings, AddressOf CanExecuteGotToManualSettings)
        _GoToProfileFavoritesCommand = New RelayCommand(AddressOf OnGoToProfileFavorites, AddressOf CanExecuteGoToProfileFavorites)
        _GoToPresetsCommand = New RelayCommand(AddressOf OnGoToPresets, AddressOf CanExecuteGoToPresets)
        _GoToJournalCommand = New RelayCommand(AddressOf OnGoToJournal)
        _GoToConnectionCommand = New RelayCommand(AddressOf OnGoToConnection)
        _GoToSettingsCommand = New RelayCommand(AddressOf OnGoToSettings)
        _OpenTalbeliaWebsiteCommand = New RelayCommand(AddressOf OnOpenTalbeliaWebsite)
        ' Relays each menu-bar CanExecuteChanged to the mirrored command here, so bound buttons
        ' re-query their enabled state when the menu bar's state changes.
        AddHandler _menuBarViewModel.QuickStartCommand.CanExecuteChanged, AddressOf OnQuickStartCommandCanExecuteChanged
        AddHandler _menuBarViewModel.ShowManualSettingsCommand.CanExecuteChanged, AddressOf OnGoToManualSettingsCommandCanExecuteChanged
        AddHandler _menuBarViewModel.ShowProfileFavoritesCommand.CanExecuteChanged, AddressOf OnGoToProfileFavoritesCommandCanExecuteChanged
        AddHandler _menuBarViewModel.ShowProfileLibraryCommand.CanExecuteChanged, AddressOf OnGoToPresetsCommandCanExecuteChanged
        AddHandler _menuBarViewModel.PropertyChanged, AddressOf OnMenuBarViewModelPropertyChanged
    End Sub

    Private Sub OnMenuBarViewModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        ' NameOf yields the bare string IsInCompanionMode, which matches the name the menu bar
        ' reports for its own property; every other property change is ignored.
        If e.PropertyName = NameOf(IsInCompanionMode) Then RaisePropertyChanged(NameOf(IsInCompanionMode))
    End Sub

#End Region

#Region "UI Logic"
    Private Sub OnOpenTalbeliaWebsite()
        ' No CloseMenuMessage is sent here, so the menu stays open, unlike for the other entries.
        MessengerInstance.Send(New OpenTalbeliaWebsiteMessage())
    End Sub

    Private Sub OnGoToSettings()
        ' The close message goes out before the show message, and MVVM Light's Send delivers to
        ' registered recipients synchronously, so receivers handle the close first.
        MessengerInstance.Send(New CloseMenuMessage())
        MessengerInstance.Send(New ShowSettingsMenuMessage())
    End Sub

    Private Sub OnGoToConnection()
        MessengerInstance.Send(New CloseMenuMessage())
        MessengerInstance.Send(New ShowConnectionManagementMenuMessage())
    End Sub


    Private Sub OnGoToJournal()
        MessengerInstance.Send(New CloseMenuMessage())
        MessengerInstance.Send(New ShowJournalDialogMessage())
    End Sub

    Private Sub OnGoToPresetsCommandCanExecuteChanged(sender As Object, e As EventArgs)
        GoToPresetsCommand.RaiseCanExecuteChanged()
    End Sub

    Private Sub OnGoToPresets()
        MessengerInstance.Send(New CloseMenuMessage())
        ' Presets maps onto the menu bar's profile library command, so both entry points run one
        ' implementation.
        _menuBarViewModel.ShowProfileLibraryCommand.Execute(Nothing)
    End Sub

    Private Function CanExecuteGoToPresets() As Boolean
        Return _menuBarViewModel.ShowProfileLibraryCommand.CanExecute(Nothing)
    End Function

    Private Sub OnGoToProfileFavoritesCommandCanExecuteChanged(sender As Object, e As EventArgs)
        GoToProfileFavoritesCommand.RaiseCanExecuteChanged()
    End Sub

    Private Sub OnGoToProfileFavorites()
        MessengerInstance.Send(New CloseMenuMessage())
        _menuBarViewModel.ShowProfileFavoritesCommand.Execute(Nothing)
    End Sub

    Private Function CanExecuteGoToProfileFavorites() As Boolean
        Return _menuBarViewModel.ShowProfileFavoritesCommand.CanExecute(Nothing)
    End Function

    Private Sub OnGoToManualSettingsCommandCanExecuteChanged(sender As Object, e As EventArgs)
        GotToManualSettingsCommand.RaiseCanExecuteChanged()
    End Sub

    Private Function CanExecuteGotToManualSettings() As Boolean
        Return _menuBarViewModel.ShowManualSettingsCommand.CanExecute(Nothing)
    End Function

    Private Sub OnGoToManualSettings()
        MessengerInstance.Send(New CloseMenuMessage())
        _menuBarViewModel.ShowManualSettingsCommand.Execute(Nothing)
    End Sub

    Private Sub OnQuickStartCommandCanExecuteChanged(sender As Object, e As EventArgs)
        QuickStartCommand.RaiseCanExecuteChanged()
    End Sub

    Private Function CanExecuteQuickStart() As Boolean
        Return _menuBarViewModel.QuickStartCommand.CanExecute(Nothing)
    End Function

    Private Sub OnQuickStart()
        ' Reuses OnCloseMenu, so quick start sends the same single CloseMenuMessage as the other
        ' entries before starting.
        OnCloseMenu()
        _menuBarViewModel.QuickStartCommand.Execute(Nothing)
    End Sub

    Private Sub OnCloseMenu()
        MessengerInstance.Send(New CloseMenuMessage())
    End Sub
#End Region

End Class
