' A view model for the start screen. Its commands close the screen and, depending on the choice,
' select a USB or Klondike connection and request that it open, open a session, start activation,
' or launch external processes. Trial-mode properties are not stored: each read sends
' GetTrialModeMessage and takes whatever mode a recipient passes back. Companion mode is kept in
' sync in both directions through messages. Process launches go through IStartAProcess, and any
' failure becomes a logged warning toast.
Imports System.Globalization
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Tracking
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Connection
Imports Talbelia.Astatine.CryptoStore
Imports Talbelia.Devices

Namespace ViewModels
    Public Class StartScreenViewModel
        Inherits ViewModelBase

        ''' <summary>
        ''' Supplies the custom trigger settings path and reports whether those settings can be
        ''' loaded.
        ''' </summary>
        Private ReadOnly _triggerSettingsConfigurationLoader As ILoadTriggerSettingsConfiguration
        Private Shared ReadOnly Log As New Logger

#Region "Commands"
        Public ReadOnly Property ContinueCommand As RelayCommand
        Public ReadOnly Property ConnectUSBCommand As RelayCommand
        Public ReadOnly Property ConnectWifiCommand As RelayCommand
        Public ReadOnly Property OpenSessionCommand As RelayCommand
        Public ReadOnly Property OpenTalbeliaWebsiteCommand As RelayCommand
        Public ReadOnly Property StartActivationWizardCommand As RelayCommand
        Public ReadOnly Property OpenCustomTriggerSettingsFolderCommand As RelayCommand
#End Region

        Private ReadOnly _processStarter As ViewModel.Helpers.IStartAProcess '** to be able to mock the process start

#Region "Properties"

        Private _isInCompanionMode As Boolean
        ''' <summary>
        ''' User-facing companion-mode switch. Changing it sends a toggle request and records a
        ''' tracking event.
        ''' </summary>
        Public Property IsInCompanionMode As Boolean
            Get
                Return _isInCompanionMode
            End Get
            Set(value As Boolean)
                ' Without this equality guard, setting the same value again would send another
                ' toggle message, which carries no target state and would flip the window mode.
                If _isInCompanionMode = value Then Return

                _isInCompanionMode = value
                RaisePropertyChanged(NameOf(IsInCompanionMode))
                MessengerInstance.Send(New ToggleWindowCompanionModeMessage)
                TrackRegulator.CurrentTracker.TrackEvent("Command", "StartScreenViewModel.ToggleCompanionMode")
            End Set
        End Property

        Public ReadOnly Property AreReachOutMessagesVisible As Boolean
            Get
                ' Always False.
                Return False
            End Get
        End Property

        Public ReadOnly Property IsTrialModeActive As Boolean
            Get
                ' Each read sends a fresh trial-mode query.
                Return GetTrialMode().IsTrialModeActive
            End Get
        End Property

        Public ReadOnly Property IsTrialModeBroken As Boolean
            Get
                Return GetTrialMode().IsTemporary
            End Get
        End Property

        Public ReadOnly Property MeasurementsLeft As String
            Get
                ' Picks the wording by count. For example, 11 uses DueLater, 10 through 2 use
                ' DueSoon, 1 uses OneLeft, and 0 or a negative count uses DueNow, which has no
                ' number inserted.
                Dim remainingCount = GetTrialMode().MeasurementsRemainingCount
                If remainingCount > 10 Then
                    Return String.Format(ViewModelResources.Activation_MeasurementsLeft_DueLater, remainingCount)
                ElseIf remainingCount > 1 Then
                    Return String.Format(ViewModelResources.Activation_MeasurementsLeft_DueSoon, remainingCount)
                ElseIf remainingCount = 1 Then
                    Return String.Format(ViewModelResources.Activation_MeasurementsLeft_OneLeft, remainingCount)
                Else
                    Return ViewModelResources.Activation_MeasurementsLeft_DueNow
                End If
            End Get
        End Property

        Public ReadOnly Property TrialModeMessage As String
            Get
                Return ViewModelResources.Activation_TrialModeSuspended
            End Get
        End Property

        Public ReadOnly Property AreCustomTriggerSettingsActive As Boolean
            Get
                ' Delegates to the loader, so the value reflects the loader's state at the moment
                ' it is read.
                Return _triggerSettingsConfigurationLoader.CanLoad
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Convenience constructor that uses the real ProcessStarter.
        ''' </summary>
        Public Sub New(triggerSettingsConfigurationLoader As ILoadTriggerSettingsConfiguration, messenger As IMessenger)
            Me.New(New ProcessStarter, triggerSettingsConfigurationLoader, messenger)
        End Sub

        Public Sub New(processStarter As IStartAProcess, triggerSettingsConfigurationLoader As ILoadTriggerSettingsConfiguration, messenger As IMessenger)
            MyBase.New(messenger)
            _processStarter = processStarter
            _triggerSettingsConfigurationLoader = triggerSettingsConfigurationLoader

            ' Each command is wrapped for tracking, with the class name and an action label.
            _ContinueCommand = New TrackingRelayCommand(AddressOf OnContinue, NameOf(StartScreenViewModel), "Continue")
            _ConnectUSBCommand = New TrackingRelayCommand(AddressOf OnConnectUSB, NameOf(StartScreenViewModel), "ConnectUSB")
            _ConnectWifiCommand = New TrackingRelayCommand(AddressOf OnConnectWifi, NameOf(StartScreenViewModel), "ConnectWiFi")
            _OpenSessionCommand = New TrackingRelayCommand(AddressOf OnOpenSession, NameOf(StartScreenViewModel), "OpenSession")
            _OpenTalbeliaWebsiteCommand = New TrackingRelayCommand(AddressOf OnOpenTalbeliaWebsite, NameOf(StartScreenViewModel), "OpenTalbeliaWebsite")
            _StartActivationWizardCommand = New TrackingRelayCommand(AddressOf OnStartActivationWizard, NameOf(StartScreenViewModel), "StartActivationWizzard")
            _OpenCustomTriggerSettingsFolderCommand = New TrackingRelayCommand(AddressOf OnOpenCustomTriggerSettingsFolder, NameOf(StartScreenViewModel), "OpenCustomTriggerSettingsFolder")

            ' Updates from the window arrive here and bypass the setter.
            MessengerInstance.Register(Of WindowCompanionModeChangedMessage)(Me, AddressOf OnWindowCompanionModeChangedMessage)
            MessengerInstance.Register(Of ShowStartScreenMessage)(Me, AddressOf OnShowStartScreenMessage)
            MessengerInstance.Register(Of ViewLanguageChangedMessage)(Me, Sub(msg) RaisePropertyChanged(""))
        End Sub

        ''' <summary>
        ''' Defaults to an unlocked trial. Because MVVM Light's Send runs recipients synchronously,
        ''' a handler that calls the callback replaces the default before the function returns. If
        ''' no handler answers, the unlocked trial is returned; if several answer, the last one
        ''' wins.
        ''' </summary>
        Private Function GetTrialMode() As IAmATrialMode
            Dim trialMode As IAmATrialMode = ViewModel.Helpers.TrialMode.CreateUnlockedTrial
            MessengerInstance.Send(New GetTrialModeMessage(Sub(mode) trialMode = mode))
            Return trialMode
        End Function

        Private Sub OnWindowCompanionModeChangedMessage(msg As WindowCompanionModeChangedMessage)
            ' Writes the backing field directly so that no ToggleWindowCompanionModeMessage is
            ' sent back, which would otherwise loop, and no tracking event is recorded for a
            ' change the user did not make here.
            _isInCompanionMode = msg.Content
            RaisePropertyChanged(NameOf(IsInCompanionMode))
        End Sub

        Private Sub OnShowStartScreenMessage(msg As ShowStartScreenMessage)
            ' Only MeasurementsLeft is refreshed when the screen is shown again; the other trial
            ' properties are left as they are.
            RaisePropertyChanged(NameOf(MeasurementsLeft))
        End Sub

        Private Sub OnContinue()
            MessengerInstance.Send(New CloseStartScreenMessage)
        End Sub

        Private Sub OnConnectUSB()
            ' The start screen is closed first. The connection type is then switched before the
            ' open request, so a synchronous handler of the request sees the newly selected USB
            ' type.
            OnContinue()
            MessengerInstance.Send(New SwitchConnectionTypeMessage(GetType(UsbConnectionType)))
            MessengerInstance.Send(New RequestOpenDeviceConnectionMessage)
        End Sub

        Private Sub OnConnectWifi()
            ' Same order as the USB path, but it selects the remote Klondike connection type.
            OnContinue()
            MessengerInstance.Send(New SwitchConnectionTypeMessage(GetType(RemoteKlondikeConnectionType)))
            MessengerInstance.Send(New RequestOpenDeviceConnectionMessage)
        End Sub

        Private Sub OnOpenSession()
            ' Unlike the other commands, this one sends its request before closing the start
            ' screen.
            MessengerInstance.Send(New Messages.Session.OpenSessionMessage)
            OnContinue()
        End Sub

        Private Sub OnOpenTalbeliaWebsite()
            OpenUrl(ViewModelResources.TalbeliaWebsiteUrl)
        End Sub

        Private Sub OpenUrl(webLink As String)
            Try
                ' Any exception from launching is caught, logged, and shown as a warning toast
                ' containing the URL and the error text; the user must dismiss the toast.
                _processStarter.Start(webLink)
            Catch ex As Exception
                Log.Error("Could not open URL.", ex)
                Dim message As String = String.Format(CultureInfo.CurrentCulture, ViewModelResources.Toast_WebsiteAccessor_OpenUrlError, webLink, ex.Message)
                Dim toast As New ToastWarning(message, ToastClosingMode.WithUserConfirmation)
                MessengerInstance.Send(New ShowToastMessage(toast))
            End Try
        End Sub

        Private Sub OnStartActivationWizard()
            OnContinue()
            MessengerInstance.Send(New StartActivationWizardMessage())
        End Sub

        Private Sub OnOpenCustomTriggerSettingsFolder()
            Try
                ' Builds explorer's /select argument so the folder opens with the file
                ' highlighted. The quotes keep a path with spaces as one argument; for example,
                ' C:\My cfg\t.xml becomes /select,"C:\My cfg\t.xml".
                Dim explorerCallParameter = $"/select,""{_triggerSettingsConfigurationLoader.ConfigurationFilePath}"""
                _processStarter.Start("explorer.exe", explorerCallParameter)
            Catch ex As Exception
                ' A failure here is handled the same way as in OpenUrl, but the toast message
                ' carries only the error text.
                Log.Error("Could not open custom trigger settings folder.", ex)
                Dim message As String = String.Format(CultureInfo.CurrentCulture, ViewModelResources.Toast_OpenCustomTriggersError, ex.Message)
                Dim toast As New ToastWarning(message, ToastClosingMode.WithUserConfirmation)
                MessengerInstance.Send(New ShowToastMessage(toast))
            End Try
        End Sub

    End Class
End Namespace
