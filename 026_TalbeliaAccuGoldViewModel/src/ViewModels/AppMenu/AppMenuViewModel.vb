' Drives the application menu: it holds the tab-selection flags and commands that the menu view
' binds to, and it talks to the rest of the program only through the messenger. The session
' actions (new, open, import, save, save as) are menu-action objects that receive
' SendCloseAppMenuMessage as a delegate. The website, activation wizard and custom-trigger-folder
' actions are tracking relay commands handled by private methods here. The constructor registers
' handlers for showing the menu, language and companion-mode changes, tab navigation and toasts.
' Trial state is never stored: each read of IsTrialModeActive or MeasurementsLeft asks for it
' again over the messenger.
Imports System.Globalization
Imports System.IO.Abstractions
Imports System.Windows.Input
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.Astatine.CryptoStore
Imports Talbelia.Devices

Namespace ViewModels.AppMenu
    Public Class AppMenuViewModel
        Inherits ViewModelBase

        ''' <summary>
        ''' Shared by all instances; written to only on the error paths of OpenUrl and
        ''' OnOpenCustomTriggerSettingsFolder.
        ''' </summary>
        Private Shared ReadOnly Log As New Obdedex.LogWrapper.Logger

        Private ReadOnly _triggerSettingsConfigurationLoader As ILoadTriggerSettingsConfiguration
        Private ReadOnly _settingsWrapper As SettingsWrapper
        Private ReadOnly _processStarter As IStartAProcess
        ''' <summary>
        ''' The tab flags are set to True by view bindings or by navigation messages;
        ''' OnTabSelectionChanged resets the five action-tab flags to False.
        ''' </summary>
        Private _isStartNewTabSelected As Boolean
        Private _isOpenTabSelected As Boolean
        Private _isImportTabSelected As Boolean
        Private _isSaveTabSelected As Boolean
        Private _isSaveAsTabSelected As Boolean
        Private _isExpandedMenuVisible As Boolean
        Private _isPresetsTabSelected As Boolean
        Private _isManualSettingsTabSelected As Boolean
        Private _isSettingsTabSelected As Boolean
        Private _isHomeTabSelected As Boolean
        Private _toast As ToastBase
        Private _isProfileFavoritesTabSelected As Boolean
        ''' <summary>
        ''' The command fields are assigned once in the constructor and exposed through read-only
        ''' properties.
        ''' </summary>
        Private _OpenSessionCommand As ICommand
        Private _OpenTalbeliaWebsiteCommand As RelayCommand
        Private _StartActivationWizardCommand As RelayCommand
        Private _OpenCustomTriggerSettingsFolderCommand As RelayCommand
        Private _TabSelectionChangedCommand As RelayCommand
        Private _NewSessionCommand As ICommand
        Private _ImportSessionCommand As ICommand
        Private _SaveSessionCommand As ICommand
        Private _SaveSessionAsCommand As ICommand


        Public ReadOnly Property OpenSessionCommand As ICommand
            Get
                Return _OpenSessionCommand
            End Get
        End Property

        Public ReadOnly Property OpenTalbeliaWebsiteCommand As RelayCommand
            Get
                Return _OpenTalbeliaWebsiteCommand
            End Get
        End Property

        Public ReadOnly Property StartActivationWizardCommand As RelayCommand
            Get
                Return _StartActivationWizardCommand
            End Get
        End Property

        Public ReadOnly Property OpenCustomTriggerSettingsFolderCommand As RelayCommand
            Get
                Return _OpenCustomTriggerSettingsFolderCommand
            End Get
        End Property

        Public ReadOnly Property TabSelectionChangedCommand As RelayCommand
            Get
                Return _TabSelectionChangedCommand
            End Get
        End Property

        Public ReadOnly Property NewSessionCommand As ICommand
            Get
                Return _NewSessionCommand
            End Get
        End Property

        Public ReadOnly Property ImportSessionCommand As ICommand
            Get
                Return _ImportSessionCommand
            End Get
        End Property

        Public ReadOnly Property SaveSessionCommand As ICommand
            Get
                Return _SaveSessionCommand
            End Get
        End Property

        Public ReadOnly Property SaveSessionAsCommand As ICommand
            Get
                Return _SaveSessionAsCommand
            End Get
        End Property

        ''' <summary>
        ''' Set from each ShowAppMenuMessage; MvvmLight's Set raises PropertyChanged only when the
        ''' value actually changes.
        ''' </summary>
        Public Property IsExpandedMenuVisible() As Boolean
            Get
                Return _isExpandedMenuVisible
            End Get
            Set(ByVal value As Boolean)
                [Set](Of Boolean)("IsExpandedMenuVisible", _isExpandedMenuVisible, value)
            End Set
        End Property


        Public Property IsHomeTabSelected() As Boolean
            Get
                Return _isHomeTabSelected
            End Get
            Set(ByVal value As Boolean)
                [Set](Of Boolean)("IsHomeTabSelected", _isHomeTabSelected, value)
            End Set
        End Property


        ''' <summary>
        ''' Used as a one-shot trigger: OnTabSelectionChanged clears it and runs NewSessionCommand,
        ''' so the tab does not stay selected.
        ''' </summary>
        Public Property IsStartNewTabSelected() As Boolean
            Get
                Return _isStartNewTabSelected
            End Get
            Set(ByVal value As Boolean)
                [Set](Of Boolean)("IsStartNewTabSelected", _isStartNewTabSelected, value)
            End Set
        End Property


        Public Property IsOpenTabSelected() As Boolean
            Get
                Return _isOpenTabSelected
            End Get
            Set(ByVal value As Boolean)
                [Set](Of Boolean)("IsOpenTabSelected", _isOpenTabSelected, value)
            End Set
        End Property

        Public Property IsImportTabSelected() As Boolean
            Get
                Return _isImportTabSelected
            End Get
            Set(ByVal value As Boolean)
                [Set](Of Boolean)("IsImportTabSelected", _isImportTabSelected, value)
            End Set
        End Property


        Public Property IsSaveTabSelected() As Boolean
            Get
                Return _isSaveTabSelected
            End Get
            Set(ByVal value As Boolean)
                [Set](Of Boolean)("IsSaveTabSelected", _isSaveTabSelected, value)
            End Set
        End Property


        Public Property IsSaveAsTabSelected() As Boolean
            Get
                Return _isSaveAsTabSelected
            End Get
            Set(ByVal value As Boolean)
                [Set](Of Boolean)("IsSaveAsTabSelected", _isSaveAsTabSelected, value)
            End Set
        End Property


        Public Property IsPresetsTabSelected() As Boolean
            Get
                Return _isPresetsTabSelected
            End Get
            Set(ByVal value As Boolean)
                [Set](Of Boolean)("IsPresetsTabSelected", _isPresetsTabSelected, value)
            End Set
        End Property


        Public Property IsProfileFavoritesTabSelected() As Boolean
            Get
                Return _isProfileFavoritesTabSelected
            End Get
            Set(ByVal value As Boolean)
                [Set](Of Boolean)("IsProfileFavoritesTabSelected", _isProfileFavoritesTabSelected, value)
            End Set
        End Property


        Public Property IsManualSettingsTabSelected() As Boolean
            Get
                Return _isManualSettingsTabSelected
            End Get
            Set(ByVal value As Boolean)
                [Set](Of Boolean)("IsManualSettingsTabSelected", _isManualSettingsTabSelected, value)
            End Set
        End Property


        Public Property IsSettingsTabSelected() As Boolean
            Get
                Return _isSettingsTabSelected
            End Get
            Set(ByVal value As Boolean)
                [Set](Of Boolean)("IsSettingsTabSelected", _isSettingsTabSelected, value)
            End Set
        End Property

        ''' <summary>
        ''' Each read sends a fresh GetTrialModeMessage, so bindings only see a new value when
        ''' PropertyChanged is raised for this property or for all properties.
        ''' </summary>
        Public ReadOnly Property IsTrialModeActive As Boolean
            Get
                Return GetTrialMode.IsTrialModeActive
            End Get
        End Property

        Public ReadOnly Property IsInCompanionMode As Boolean
            Get
                Return _settingsWrapper.IsInCompanionMode
            End Get
        End Property

        ''' <summary>
        ''' Chooses the resource text by remaining count: 11 or more uses DueLater, 2 to 10 uses
        ''' DueSoon, exactly 1 uses OneLeft, and 0 or negative uses DueNow with no number. For
        ''' example, 5 gives DueSoon formatted with 5, and 11 gives DueLater with 11.
        ''' </summary>
        Public ReadOnly Property MeasurementsLeft As String
            Get
                Dim measurementCount As Integer = GetTrialMode.MeasurementsRemainingCount
                Dim text As String
                If measurementCount > 10 Then
                    text = String.Format(My.Resources.ViewModelResources.Activation_MeasurementsLeft_DueLater, measurementCount)

                ElseIf measurementCount > 1 Then
                    text = String.Format(My.Resources.ViewModelResources.Activation_MeasurementsLeft_DueSoon, measurementCount)

                ElseIf measurementCount = 1 Then
                    text = String.Format(My.Resources.ViewModelResources.Activation_MeasurementsLeft_OneLeft, measurementCount)

                Else
                    text = My.Resources.ViewModelResources.Activation_MeasurementsLeft_DueNow
                End If
                Return text
            End Get

        End Property

        ''' <summary>
        ''' Asks the loader on every read. Bindings refresh it only when all properties are raised,
        ''' as happens after a language change.
        ''' </summary>
        Public ReadOnly Property AreCustomTriggerSettingsActive As Boolean
            Get
                Return _triggerSettingsConfigurationLoader.CanLoad()
            End Get
        End Property

        ''' <summary>
        ''' Replaced by OnShowToast on each ShowToastMessage; the view binds to whichever toast
        ''' instance is current.
        ''' </summary>
        Public Property Toast As ToastBase
            Get
                Return _toast
            End Get
            Set(value As ToastBase)
                [Set](Of ToastBase)("Toast", _toast, value)
            End Set
        End Property

        ''' <summary>
        ''' Convenience constructor that supplies a real ProcessStarter and FileSystem; the second
        ''' constructor accepts substitutes for them.
        ''' </summary>
        Public Sub New(triggerSettingsConfigurationLoader As ILoadTriggerSettingsConfiguration, messenger As IMessenger, settings As SettingsWrapper)
            Me.New(New ProcessStarter, triggerSettingsConfigurationLoader, messenger, New FileSystem, settings)

        End Sub

        Public Sub New(processStarter As IStartAProcess, triggerSettingsConfigurationLoader As ILoadTriggerSettingsConfiguration, messenger As IMessenger,
                       fileSystem As IFileSystem, settings As SettingsWrapper)
            MyBase.New(messenger)
            _processStarter = processStarter
            _triggerSettingsConfigurationLoader = triggerSettingsConfigurationLoader
            _settingsWrapper = settings
            ' Each tracking command is given the class name and an action name as labels alongside
            ' its handler.
            _OpenTalbeliaWebsiteCommand = New TrackingRelayCommand(AddressOf OnOpenTalbeliaWebsite, "AppMenuViewModel", "OpenTalbeliaWebsite")
            _StartActivationWizardCommand = New TrackingRelayCommand(AddressOf OnStartActivationWizard, "AppMenuViewModel", "StartActivationWizzard")
            _OpenCustomTriggerSettingsFolderCommand = New TrackingRelayCommand(AddressOf OnOpenCustomTriggerSettingsFolder, "AppMenuViewModel", "OpenCustomTriggerSettingsFolder")
            _TabSelectionChangedCommand = New TrackingRelayCommand(AddressOf OnTabSelectionChanged, "AppMenuViewModel", "TabSelectionChanged")
            ' Each menu action is built for its message type and receives SendCloseAppMenuMessage
            ' as a delegate, together with an action name.
            _OpenSessionCommand = New SendMessageDependingOnMeasuringStateMenuAction(Of OpenSessionMessage)(AddressOf SendCloseAppMenuMessage, "OpenSession")
            _NewSessionCommand = New SendMessageDependingOnMeasuringStateMenuAction(Of StartNewSessionMessage)(AddressOf SendCloseAppMenuMessage, "NewSession")
            _ImportSessionCommand = New SendMessageDependingOnMeasuringStateMenuAction(Of ImportSessionMessage)(AddressOf SendCloseAppMenuMessage, "ImportSession")
            _SaveSessionCommand = New SaveSessionMenuAction(AddressOf SendCloseAppMenuMessage, "SaveSession")
            _SaveSessionAsCommand = New SaveSessionAsMenuAction(AddressOf SendCloseAppMenuMessage, "SaveSessionAs")
            ' Registering with Me as the recipient ties these handlers to this instance for as
            ' long as the messenger keeps the registration.
            MessengerInstance.Register(Of ShowAppMenuMessage)(Me, AddressOf OnShowAppMenuMessage)
            MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, Sub(msg)
                                                                                 ' An empty property name tells bindings that every
                                                                                 ' property changed, so localized text such as
                                                                                 ' MeasurementsLeft is read again in the new
                                                                                 ' language.
                                                                                 Me.RaisePropertyChanged(String.Empty)
                                                                             End Sub)
            MessengerInstance.Register(Of GoToAppMenuPresetsTabMessage)(Me, AddressOf OnGoToAppMenuPresetsTab)
            MessengerInstance.Register(Of GoToAppMenuManualSettingsTabMessage)(Me, AddressOf OnGoToAppMenuManualSettingsTab)
            MessengerInstance.Register(Of GoToAppMenuProfileFavoritesTabMessage)(Me, AddressOf OnGoToAppMenuProfileFavoritesTab)
            MessengerInstance.Register(Of ShowToastMessage)(Me, AddressOf OnShowToast)
            ' The handler is a Function returning Object, so it is wrapped in a lambda; the
            ' returned Nothing is discarded.
            MessengerInstance.Register(Of WindowCompanionModeChangedMessage)(Me, Function(a) OnCompanionModeChanged())
            ' Placeholder toast with empty text and auto-hide, so Toast has a value before the
            ' first ShowToastMessage arrives.
            _toast = New ToastInfo("", ToastClosingMode.AutoHide())

        End Sub

        Private Function OnCompanionModeChanged() As Object
            Me.RaisePropertyChanged("IsInCompanionMode")
            Return Nothing
        End Function

        ''' <summary>
        ''' These navigation handlers only set their flag to True. OnTabSelectionChanged never
        ''' resets these flags, so the tab stays selected.
        ''' </summary>
        Private Sub OnGoToAppMenuProfileFavoritesTab(obj As GoToAppMenuProfileFavoritesTabMessage)
            IsProfileFavoritesTabSelected = True
        End Sub

        Private Sub OnGoToAppMenuPresetsTab(obj As GoToAppMenuPresetsTabMessage)
            IsPresetsTabSelected = True
        End Sub

        Private Sub OnGoToAppMenuManualSettingsTab(msg As GoToAppMenuManualSettingsTabMessage)
            IsManualSettingsTabSelected = True
        End Sub

        ''' <summary>
        ''' Checks the action tabs in a fixed order: new, open, import, save, save as. The first
        ''' selected flag is cleared before its command runs, so that tab behaves like a button.
        ''' Only one action runs per call: if Open and Save are both True, only Open runs and Save
        ''' stays True until the next call. Selecting home, presets, favorites, manual settings or
        ''' settings does nothing here.
        ''' </summary>
        Private Sub OnTabSelectionChanged()

            If IsStartNewTabSelected Then
                IsStartNewTabSelected = False
                NewSessionCommand.Execute(Nothing)
                Return
            End If

            If IsOpenTabSelected Then
                IsOpenTabSelected = False
                OpenSessionCommand.Execute(Nothing)
                Return
            End If


            If IsImportTabSelected Then
                IsImportTabSelected = False
                ImportSessionCommand.Execute(Nothing)
                Return
            End If


            If IsSaveTabSelected Then
                IsSaveTabSelected = False
                SaveSessionCommand.Execute(Nothing)
                Return
            End If


            If IsSaveAsTabSelected Then
                IsSaveAsTabSelected = False
                SaveSessionAsCommand.Execute(Nothing)
                Return
            End If
        End Sub

        ''' <summary>
        ''' Starts from an unlocked trial as the default. The message carries a callback that
        ''' overwrites the local if a recipient answers. MvvmLight delivers Send synchronously, so
        ''' the answer is in place before the Return; with no recipient, the default is returned.
        ''' </summary>
        Private Function GetTrialMode() As IAmATrialMode
            Dim trialMode As IAmATrialMode = ViewModel.Helpers.TrialMode.CreateUnlockedTrial()
            MessengerInstance.Send(New GetTrialModeMessage(Sub(receivedTrialMode) trialMode = receivedTrialMode))
            Return trialMode
        End Function

        ''' <summary>
        ''' Raising MeasurementsLeft makes the count be queried again each time the menu is shown,
        ''' because that property caches nothing.
        ''' </summary>
        Private Sub OnShowAppMenuMessage(ByVal msg As ShowAppMenuMessage)
            IsExpandedMenuVisible = msg.WithExpandedMenu
            Me.RaisePropertyChanged("MeasurementsLeft")
        End Sub

        ''' <summary>
        ''' Closes the menu; OnStartActivationWizard calls it before sending its own message.
        ''' </summary>
        Private Sub OnContinue()
            SendCloseAppMenuMessage()
        End Sub

        ''' <summary>
        ''' Passed as a delegate to every menu action, and called directly when the toast or wizard
        ''' paths need the menu closed.
        ''' </summary>
        Private Sub SendCloseAppMenuMessage()
            MessengerInstance.Send(New CloseAppMenuMessage)
        End Sub

        ''' <summary>
        ''' The toast is replaced first and shown last, so the main window is brought forward and
        ''' the menu is closed before the toast appears. Only the flags set on the message trigger
        ''' those extra messages.
        ''' </summary>
        Private Sub OnShowToast(ByVal msg As ShowToastMessage)
            Toast = msg.Content
            If msg.ActivateMainWindow Then
                MessengerInstance.Send(New BringMainWindowIntoViewMessage)
            End If
            If msg.CloseMenu Then
                MessengerInstance.Send(New CloseAppMenuMessage)
            End If

            Toast.Show()
        End Sub

        Private Sub OnOpenTalbeliaWebsite()
            OpenUrl(My.Resources.ViewModelResources.TalbeliaWebsiteUrl)
        End Sub

        ''' <summary>
        ''' Failures from starting the process are logged and then reported as a warning toast that
        ''' needs user confirmation. The toast message is sent over the messenger, so this
        ''' instance's own OnShowToast receives and displays it.
        ''' </summary>
        Private Sub OpenUrl(ByVal webLink As String)
            Try
                _processStarter.Start(webLink)

            Catch ex As Exception
                Log.Error("Could not open URL.", ex)
                Dim errorMessage = String.Format(CultureInfo.CurrentCulture, My.Resources.ViewModelResources.Toast_WebsiteAccessor_OpenUrlError, webLink, ex.Message)
                Dim toastMsg = New ShowToastMessage(New ToastWarning(errorMessage, ToastClosingMode.WithUserConfirmation()))
                MessengerInstance.Send(toastMsg)
            End Try
        End Sub

        ''' <summary>
        ''' The menu is closed before the wizard is requested, so the wizard does not open behind
        ''' it.
        ''' </summary>
        Private Sub OnStartActivationWizard()
            OnContinue()
            MessengerInstance.Send(New StartActivationWizardMessage())
        End Sub

        Private Sub OnOpenCustomTriggerSettingsFolder()
            Try
                ' The /select switch makes Explorer open the containing folder with the file
                ' highlighted. The quotes keep a path with spaces as one argument: C:\a b\t.json
                ' becomes /select,"C:\a b\t.json".
                Dim args As String = $"/select,""{_triggerSettingsConfigurationLoader.ConfigurationFilePath}"""
                _processStarter.Start("explorer.exe", args)

            Catch ex As Exception
                Log.Error("Could not open custom trigger settings folder.", ex)
                ' Unlike OpenUrl, the error text here includes only the exception message, not the
                ' path.
                Dim errorMessage = String.Format(CultureInfo.CurrentCulture, My.Resources.ViewModelResources.Toast_OpenCustomTriggersError, ex.Message)
                Dim toastMsg = New ShowToastMessage(New ToastWarning(errorMessage, ToastClosingMode.WithUserConfirmation()))
                MessengerInstance.Send(toastMsg)
            End Try
        End Sub


    End Class
End Namespace
