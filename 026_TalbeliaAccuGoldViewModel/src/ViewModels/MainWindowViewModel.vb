' Root view model of the main window. The constructor builds each child view model once, wires
' shared dependencies such as a single bandwidth filter and the grid profile collection, and
' exposes the children as read-only properties for binding. Outside design mode it creates
' commands and registers messenger subscriptions. Most commands only send a message for other
' listeners to act on. Incoming messages drive window state: a companion-mode change swaps the
' displayed content and the grid the session feeds, and toast messages replace the current toast.
' Dispose releases the owned children once.
Imports System.Windows
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Profiles
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Additional
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Main
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Wave
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session
Imports Talbelia.AccuGold.ViewModel.Toast

Namespace ViewModels
Public Class MainWindowViewModel
    Inherits ViewModelBase
    Implements IDisposable

    ''' <summary>
    ''' Profiles from the measure profile store, shared by the measurement, wave and companion view
    ''' models.
    ''' </summary>
    ReadOnly _viewingProfileCollectionViewModel As ViewingProfileCollectionViewModel
    ''' <summary>
    ''' Profiles from the list profile store, shared by the session view model and the grid profile
    ''' menu.
    ''' </summary>
    Private ReadOnly _gridProfileCollectionViewModel As ViewingProfileCollectionViewModel
    Private ReadOnly _gridProfileMenuViewModel As ProfileMenuViewModel
    ReadOnly _sessionViewModel As SessionViewModel
    ReadOnly _measurementViewModel As MeasurementMainViewModel
    ReadOnly _waveViewModel As MeasurementWaveViewModel
    ReadOnly _sensorsViewModel As MeasurementAdditionalViewModel
    ReadOnly _listViewModel As ListViewModel
    ReadOnly _companionViewModel As CompanionViewModel
    Private ReadOnly _settingsWrapper As SettingsWrapper
    Private Shared ReadOnly Log As Logger = New Logger("Talbelia.AccuGold.ViewModel.RuntimeViewModels.MainWindowViewModel")
    Private _currentContentViewModel As ViewModelBase
    Private _toast As ToastBase
    ''' <summary>
    ''' The companion-mode message handler writes this field directly and raises the change itself.
    ''' </summary>
    Private _isInCompanionMode As Boolean
    Private _onLoadedCommand As RelayCommand
    Private _onRenderedCommand As RelayCommand
    Private _toggleCompanionModeCommand As RelayCommand
    ''' <summary>
    ''' Guards Dispose so the children are disposed at most once.
    ''' </summary>
    Private _isDisposed As Boolean

    Public Property CurrentContentViewModel As ViewModelBase
        Get
            Return _currentContentViewModel
        End Get
        Set
            _currentContentViewModel = Value
            RaisePropertyChanged(NameOf(CurrentContentViewModel))
        End Set
    End Property

    ''' <summary>
    ''' The window title: the program's product name.
    ''' </summary>
    Public ReadOnly Property Title As String
        Get
            Return My.Application.Info.ProductName
        End Get
    End Property

    Public ReadOnly Property SessionViewModel As SessionViewModel
        Get
            Return _sessionViewModel
        End Get
    End Property


    Public ReadOnly Property MeasurementViewModel As MeasurementMainViewModel
        Get
            Return _measurementViewModel
        End Get
    End Property

    Public ReadOnly Property WaveViewModel As MeasurementWaveViewModel
        Get
            Return _waveViewModel
        End Get
    End Property

    Public ReadOnly Property SensorsViewModel As MeasurementAdditionalViewModel
        Get
            Return _sensorsViewModel
        End Get
    End Property

    Public ReadOnly Property CompanionViewModel As CompanionViewModel
        Get
            Return _companionViewModel
        End Get
    End Property

    Public ReadOnly Property ListViewModel As ListViewModel
        Get
            Return _listViewModel
        End Get
    End Property

    Public Property Toast As ToastBase
        Get
            Return _toast
        End Get
        Set
            _toast = Value
            RaisePropertyChanged(NameOf(Toast))
        End Set
    End Property

    ''' <summary>
    ''' The setter ignores unchanged values. It does not swap content; only the companion-mode
    ''' message handler does that.
    ''' </summary>
    Public Property IsInCompanionMode As Boolean
        Get
            Return _isInCompanionMode
        End Get
        Set
            If (_isInCompanionMode = Value) Then Return
            _isInCompanionMode = Value
            RaisePropertyChanged(NameOf(IsInCompanionMode))
        End Set
    End Property

    Public ReadOnly Property OnLoadedCommand As RelayCommand
        Get
            Return _onLoadedCommand
        End Get
    End Property

    Public ReadOnly Property OnRenderedCommand As RelayCommand
        Get
            Return _onRenderedCommand
        End Get
    End Property

    Public ReadOnly Property ToggleCompanionModeCommand As RelayCommand
        Get
            Return _toggleCompanionModeCommand
        End Get
    End Property

    ''' <summary>
    ''' Order matters here. The grid profile collection must exist before the pair, menu, session
    ''' and list view model that use it. The list view model must exist before its grid is handed to
    ''' the session.
    ''' </summary>
    Public Sub New(settingsWrapper As SettingsWrapper, messenger As IMessenger)
        MyBase.New(messenger)
        _settingsWrapper = settingsWrapper

        _viewingProfileCollectionViewModel = ViewingProfileCollectionViewModel.LoadFromProfileStore(New MeasureProfileStore())
        _gridProfileCollectionViewModel = ViewingProfileCollectionViewModel.LoadFromProfileStore(New ListProfileStore())
        ' The grid pair starts on the first loaded list profile, or Nothing when that store yields
        ' none.
        Dim pair = New MeasurementDisplayProfilePair With {.Profile = _gridProfileCollectionViewModel.FirstOrDefault()}
        _gridProfileMenuViewModel = New ProfileMenuViewModel(_gridProfileCollectionViewModel, pair)
        _sessionViewModel = New SessionViewModel(messenger, _gridProfileCollectionViewModel)
        ' One filter instance is passed to the measurement, wave and companion view models, so all
        ' three work against the same filter object.
        Dim bandwidthFilterViewModel = New BandwidthFilterViewModel()
        _measurementViewModel = New MeasurementMainViewModel(bandwidthFilterViewModel, New ClipboardWrapper(), _settingsWrapper, messenger, _viewingProfileCollectionViewModel, New RawDataExporter())
        ' The wave view model receives only the collection's AutoProfile, not the whole
        ' collection.
        _waveViewModel = New MeasurementWaveViewModel(bandwidthFilterViewModel, _viewingProfileCollectionViewModel.AutoProfile, settingsWrapper)
        _sensorsViewModel = New MeasurementAdditionalViewModel()
        ' MessengerInstance returns the messenger given to the base constructor, falling back to
        ' the default messenger if that was Nothing.
        _listViewModel = New ListViewModel(MyBase.MessengerInstance, _settingsWrapper, _gridProfileMenuViewModel)

        _companionViewModel = New CompanionViewModel(bandwidthFilterViewModel, New ClipboardWrapper(), _settingsWrapper, messenger, _viewingProfileCollectionViewModel, _gridProfileMenuViewModel)
        ' Starts in desktop mode, with desktop content and the session feeding the list view's
        ' grid, matching the Else branch of UpdateCurrentContentViewModel.
        _currentContentViewModel = New DesktopViewModel()
        _sessionViewModel.SetGridViewModel(_listViewModel.GridViewModel)
        ' In the designer no commands or subscriptions are set up, so the command properties stay
        ' Nothing there.
        If (Not IsInDesignMode) Then
            Call InitCommands()

            Call InitMessaging()
        End If

        ' An empty, auto-hiding info toast keeps Toast non-null before any ShowToastMessage
        ' arrives.
        _toast = New ToastInfo("", ToastClosingMode.AutoHide())
    End Sub

    Private Sub InitCommands()
        ShowMenuCommand = New RelayCommand(AddressOf OnShowMenu)
        ShowAboutDialogCommand = New RelayCommand(AddressOf OnShowAboutDialog)
        ShowJournalCommand = New RelayCommand(AddressOf OnShowJournalCommand)
        ShowShareRawSessionDialogCommand = New RelayCommand(AddressOf OnShowShareRawSessionDialogCommand)
        _onLoadedCommand = New RelayCommand(AddressOf OnLoaded)
        _onRenderedCommand = New RelayCommand(AddressOf OnRendered)
        ' Companion toggling uses TrackingRelayCommand with a class and action name, unlike the
        ' plain RelayCommands above.
        _toggleCompanionModeCommand = New TrackingRelayCommand(AddressOf OnToggleCompanionMode, NameOf(MainWindowViewModel), "ToggleCompanionMode")
    End Sub

    ''' <summary>
    ''' Each command handler only sends a message; listeners elsewhere do the actual work.
    ''' </summary>
    Private Sub OnShowShareRawSessionDialogCommand()
        MessengerInstance.Send(New ShowShareRawSessionDialogMessage())
    End Sub

    Private Sub OnShowAboutDialog()
        MessengerInstance.Send(New ShowAboutDialogMessage())
    End Sub

    Private Sub OnShowJournalCommand()
        MessengerInstance.Send(New ShowJournalDialogMessage())
    End Sub

    Private Sub OnToggleCompanionMode()
        ' This only requests the change. IsInCompanionMode updates when a
        ' WindowCompanionModeChangedMessage comes back.
        MessengerInstance.Send(New ToggleWindowCompanionModeMessage())
    End Sub

    Private Sub OnLoaded()
        MessengerInstance.Send(New MainViewModelLoadedMessage())
    End Sub

    Private Sub OnRendered()
        MessengerInstance.Send(New MainViewModelRenderedMessage())
    End Sub

    ''' <summary>
    ''' Four message types are handled. The close handler is Shared, so it touches no instance
    ''' state.
    ''' </summary>
    Private Sub InitMessaging()
        MessengerInstance.Register(Of ShowToastMessage)(Me, AddressOf OnShowToast)
        MessengerInstance.Register(Of CloseApplicationMessage)(Me, AddressOf OnCloseApplication)
        MessengerInstance.Register(Of WindowCompanionModeChangedMessage)(Me, AddressOf OnWindowCompanionModeChangedMessage)
        MessengerInstance.Register(Of ConfirmRecordingInHistoricSessionMessage)(Me, AddressOf OnConfirmRecordingInHistoricSessionMessage)
    End Sub

    ''' <summary>
    ''' Asks the user whether to record into an older session. The message's callback receives True
    ''' from the primary action and False from the cancel action. This method itself never calls it.
    ''' </summary>
    Private Sub OnConfirmRecordingInHistoricSessionMessage(message As ConfirmRecordingInHistoricSessionMessage)
        Dim helper = New DispatcherHelper()
        helper.Initialize()
        ' The toast is built and sent inside CheckBeginInvokeOnUI, so it is created on the UI
        ' thread even if the message arrived on another thread.
        helper.CheckBeginInvokeOnUI(Sub()
            Dim confirmToast = New ToastHelp(
                                    ViewModelResources.Toast_MeasuringIntoOlderSessionWarning_Title,
                                    ViewModelResources.Toast_MeasuringIntoOlderSessionWarning_Text,
                                    Sub() message.Content.Invoke(True),
                                    ViewModelResources.Toast_DefaultPrimaryActionName_Text,
                                    Nothing, Nothing,
                                    Sub() message.Content.Invoke(False),
                                    ViewModelResources.Toast_DefaultCancelActionName_Text
                                )
            ' It goes through the messenger rather than ShowToast, so OnShowToast handles it like
            ' any other toast, including its activation and menu-closing flags.
            MessengerInstance.Send(New ShowToastMessage(confirmToast))
        End Sub)
    End Sub

    ''' <summary>
    ''' The field is set and the change raised even when the mode is unchanged. Content and the
    ''' session's grid are then swapped to match.
    ''' </summary>
    Private Sub OnWindowCompanionModeChangedMessage(ByVal msg As WindowCompanionModeChangedMessage)
        _isInCompanionMode = msg.Content
        RaisePropertyChanged(NameOf(IsInCompanionMode))
        UpdateCurrentContentViewModel
    End Sub

    Private Sub OnShowToast(ByVal msg As ShowToastMessage)

        ' Window activation and menu closing are requested before the toast is assigned and shown.
        If msg.ActivateMainWindow Then MessengerInstance.Send(Of BringMainWindowIntoViewMessage)(New BringMainWindowIntoViewMessage())
        If msg.CloseMenu Then MessengerInstance.Send(Of CloseMenuMessage)(New CloseMenuMessage())

        ShowToast(msg.Content)


    End Sub

    ''' <summary>
    ''' Assigning through the property raises PropertyChanged, so the view is bound to the new toast
    ''' before Show runs on it.
    ''' </summary>
    Private Sub ShowToast(toastModel As ToastBase)
        Toast = toastModel
        Toast.Show()
    End Sub

    ''' <summary>
    ''' The handler returns at once. A background task waits 1500 ms, then dispatches Shutdown to
    ''' the UI thread, because a WPF Application must be shut down from its own thread.
    ''' </summary>
    Private Shared Sub OnCloseApplication(msg As CloseApplicationMessage)
        Log.Debug("Main Window View Model Received Close Application Message")
        Task.Run(
            Sub()
                System.Threading.Thread.Sleep(1500)
                Dim helper = New DispatcherHelper()
                helper.CheckBeginInvokeOnUI(
                    Sub() Application.Current.Shutdown())
            End Sub)
    End Sub

    ''' <summary>
    ''' Keeps content and the session's grid in step. Companion mode reuses the single companion
    ''' view model, while desktop mode creates a fresh DesktopViewModel on each call.
    ''' </summary>
    Private Sub UpdateCurrentContentViewModel()
        If _isInCompanionMode Then
            _sessionViewModel.SetGridViewModel(_companionViewModel.GridViewModel)
            CurrentContentViewModel = _companionViewModel

        Else
            _sessionViewModel.SetGridViewModel(_listViewModel.GridViewModel)
            CurrentContentViewModel = New DesktopViewModel
        End If
    End Sub

    Private Sub OnShowMenu()
        MessengerInstance.Send(Of ShowMenuMessage)(New ShowMenuMessage)
    End Sub

    ''' <summary>
    ''' The six children are disposed only when called with disposing True. The flag is set either
    ''' way, so later calls return early.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If _isDisposed Then Return

        If disposing Then
            _waveViewModel.Dispose()
            _sessionViewModel.Dispose()
            _measurementViewModel.Dispose()
            _companionViewModel.Dispose()
            _sensorsViewModel.Dispose()
            _listViewModel.Dispose()
        End If

        _isDisposed = True
    End Sub

    ''' <summary>
    ''' Follows the standard dispose pattern, so a derived class can extend cleanup by overriding
    ''' Dispose(Boolean).
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


    ''' <summary>
    ''' These four command properties are set only by InitCommands, so they are Nothing in design
    ''' mode.
    ''' </summary>
    Public Property ShowMenuCommand As RelayCommand

    Public Property ShowAboutDialogCommand As RelayCommand

    Public Property ShowJournalCommand As RelayCommand

    Public Property ShowShareRawSessionDialogCommand As RelayCommand
End Class
End Namespace
