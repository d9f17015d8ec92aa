' Base for device settings menus: it holds the menu's visibility, a close command, a toggle
' command that asks for the menu through ShowDeviceSettingsMenuMessage rather than flipping
' IsVisible, helpers that post toast notifications through the messenger, and a delayed auto-hide.
' Derived menus supply DeviceName and OnMenuIsShown.
Imports Obdedex.LogWrapper
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation

Namespace ViewModels.Device.Settings
Public MustInherit Class SettingsMenuViewModelBase

    Inherits ViewModelBase

    Private _isVisible As Boolean = False
    ''' <summary>
    ''' Scheduler for the delayed hide; SetShortAutoHide hands it AutoHideSettings with a delay of
    ''' 2000.
    ''' </summary>
    ReadOnly _settingsAutoHide As New FutureTask
    Private _toggleVisibilityCommand As RelayCommand

    Public MustOverride ReadOnly Property DeviceName As String

    Protected MustOverride Sub OnMenuIsShown()

    Public Property IsVisible As Boolean
        Get
            Return _isVisible
        End Get
        Set(ByVal value As Boolean)
            _isVisible = value
            RaisePropertyChanged("IsVisible")
        End Set
    End Property

    ''' <summary>
    ''' Overridable so a derived menu can supply its own command; the base field is still created in
    ''' the constructor.
    ''' </summary>
    Public Overridable ReadOnly Property ToggleVisibilityCommand As RelayCommand
        Get
            Return _toggleVisibilityCommand
        End Get
    End Property

    ''' <summary>
    ''' Hides the menu: the close button of the flyout that shows it.
    ''' </summary>
    Public ReadOnly Property CloseCommand As New RelayCommand(Sub() IsVisible = False)

    Protected Sub New(messenger As IMessenger)
        MyBase.New(messenger)

        ' Runs in the base constructor, before any derived constructor body.
        InitCommands()

    End Sub

    Private Sub InitCommands()
        _toggleVisibilityCommand = New RelayCommand(AddressOf OnToggleVisibility)
    End Sub

    Private Sub OnToggleVisibility()

        MessengerInstance.Send(Of ShowDeviceSettingsMenuMessage)(New ShowDeviceSettingsMenuMessage)
    End Sub

    Protected Sub ShowInfoMessage(text As String)
        ' Info toasts close on their own; the warnings below stay until the user closes them.
        Dim notification As New ToastInfo(text, ToastClosingMode.AutoHide)
        Dim msg As New ShowToastMessage(notification)
        MessengerInstance.Send(Of ShowToastMessage)(msg)
    End Sub

    Protected Sub ShowWarningMessage(text As String)
        Dim notification As New ToastWarning(text, ToastClosingMode.WithUserConfirmation) ' User has to close this toast
        Dim msg As New ShowToastMessage(notification)
        MessengerInstance.Send(Of ShowToastMessage)(msg)
    End Sub

    Protected Sub ShowWarningMessage(title As String, body As String)
        Dim notification As New ToastWarning(title, body, ToastClosingMode.WithUserConfirmation) ' User has to close this toast
        Dim msg As New ShowToastMessage(notification)
        MessengerInstance.Send(Of ShowToastMessage)(msg)
    End Sub

    Protected Sub SetShortAutoHide()
        _settingsAutoHide.SetTask(AddressOf AutoHideSettings, 2000)
    End Sub

    ''' <summary>
    ''' Hides only when visible and swallows any exception, so a failure in the property change
    ''' handlers does not escape the scheduled call.
    ''' </summary>
    Private Sub AutoHideSettings()
        Try
            If (IsVisible) Then IsVisible = False
        Catch ex As Exception
        End Try

    End Sub


End Class
End Namespace
