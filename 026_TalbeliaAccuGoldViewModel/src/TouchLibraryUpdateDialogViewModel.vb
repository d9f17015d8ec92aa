' Backs a dialog about outdated profile libraries or firmware and about pushing a library update
' to the device. Each of three outdated messages fills the title, text and close caption from
' resources and clears the transfer flag. Only YukonDeviceProfileLibraryOutdatedMessage shows the
' update button. The update command just posts a RequestLibraryUpdateFileTransferMessage, after
' which FileTransferStateChangedMessage broadcasts drive the progress, the in-progress flag and
' the dialog text. Whichever message arrives last decides what the dialog shows.
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports GalaSoft.MvvmLight.Messaging
Imports GalaSoft.MvvmLight.Threading
Imports Talbelia.AccuGold.ViewModel.Messages

Public Class TouchLibraryUpdateDialogViewModel
    Inherits ViewModelBase


    Private _dialogTitle As String
    Public Property DialogTitle As String
        Get
            Return _dialogTitle
        End Get
        Private Set(value As String)
            _dialogTitle = value
            RaisePropertyChanged(NameOf(DialogTitle))
        End Set
    End Property
    Private _dialogText As String
    Public Property DialogText As String
        Get
            Return _dialogText
        End Get
        Private Set(value As String)
            _dialogText = value
            RaisePropertyChanged(NameOf(DialogText))
        End Set
    End Property
    ''' <summary>
    ''' No can-execute predicate, so the command runs whenever invoked, including during a transfer.
    ''' </summary>
    Private _updateCommand As New RelayCommand(AddressOf StartUpdateCommand)
    Public ReadOnly Property UpdateCommand As RelayCommand
        Get
            Return _updateCommand
        End Get
    End Property

    Private _isUpdateButtonVisible As Boolean
    Public Property IsUpdateButtonVisible As Boolean
        Get
            Return _isUpdateButtonVisible
        End Get
        Private Set(value As Boolean)
            _isUpdateButtonVisible = value
            RaisePropertyChanged(NameOf(IsUpdateButtonVisible))
        End Set
    End Property

    Private _isTransferInProgress As Boolean
    Public Property IsTransferInProgress As Boolean
        Get
            Return _isTransferInProgress
        End Get
        Set(value As Boolean)
            _isTransferInProgress = value
            RaisePropertyChanged(NameOf(IsTransferInProgress))
            ' AreControlsEnabled is derived from this flag, so its change is announced here as
            ' well.
            RaisePropertyChanged(NameOf(AreControlsEnabled))
        End Set
    End Property

    Private _transferProgress As Double
    Public Property TransferProgress As Double
        Get
            Return _transferProgress
        End Get
        Set(value As Double)
            _transferProgress = value
            RaisePropertyChanged(NameOf(TransferProgress))
        End Set
    End Property

    Public ReadOnly Property AreControlsEnabled As Boolean
        Get
            Return Not IsTransferInProgress
        End Get
    End Property

    Private _closeButtonText As String
    Public Property CloseButtonText As String
        Get
            Return _closeButtonText
        End Get
        Set
            _closeButtonText = Value
            RaisePropertyChanged(NameOf(CloseButtonText))
        End Set
    End Property

    Public Sub New(messenger As IMessenger)
        MyBase.New(messenger)
        IsTransferInProgress = False

        ' MessengerInstance is the messenger given to the base constructor, so all four
        ' subscriptions use it.
        MessengerInstance.Register(Of YukonDeviceProfileLibraryOutdatedMessage)(Me,
            Sub(msg)
                SetUpdateAvailableMessage()
            End Sub
        )
        MessengerInstance.Register(Of YukonDeviceFirmwareOutdatedMessage)(Me,
            Sub(msg)
                SetFirmwareOutdatedMessage()
            End Sub
        )
        MessengerInstance.Register(Of LocalProfileLibraryOutdatedMessage)(Me,
            Sub(msg)
                SetLocalLibraryOutdatedMessage()
            End Sub
        )

        MessengerInstance.Register(Of FileTransferStateChangedMessage)(Me,
            Sub(msg As FileTransferStateChangedMessage)
                UpdateTransferState(msg.TransferProgress, msg.TransferState)
            End Sub)
    End Sub

    ''' <summary>
    ''' Resets the dialog to an ignorable update offer: transfer flag cleared, close button given
    ''' its ignore caption and the update button shown.
    ''' </summary>
    Private Sub SetUpdateAvailableMessage()
        IsTransferInProgress = False
        CloseButtonText = My.Resources.ViewModelResources.TouchLibraryUpdateDialog_CloseButtonIgnore_Content
        DialogTitle = My.Resources.ViewModelResources.TouchLibraryUpdateDialog_UpdateAvailable_DialogTitle
        DialogText = My.Resources.ViewModelResources.TouchLibraryUpdateDialog_UpdateAvailable_DialogMessage
        IsUpdateButtonVisible = True
    End Sub

    Private Sub SetFirmwareOutdatedMessage()
        IsTransferInProgress = False
        CloseButtonText = My.Resources.ViewModelResources.TouchLibraryUpdateDialog_CloseButtonIgnore_Content
        DialogTitle = My.Resources.ViewModelResources.TouchLibraryUpdateDialog_FirmwareOutdated_DialogTitle
        DialogText = My.Resources.ViewModelResources.TouchLibraryUpdateDialog_FirmwareOutdated_DialogMessage
        ' The device firmware is too old, so the update button is hidden.
        IsUpdateButtonVisible = False

    End Sub

    ''' <summary>
    ''' Same as the firmware case but with the local-library texts, again without the update button.
    ''' </summary>
    Private Sub SetLocalLibraryOutdatedMessage()
        IsTransferInProgress = False
        CloseButtonText = My.Resources.ViewModelResources.TouchLibraryUpdateDialog_CloseButtonIgnore_Content
        DialogTitle = My.Resources.ViewModelResources.TouchLibraryUpdateDialog_LocalLibraryDeprecated_DialogTitle
        DialogText = My.Resources.ViewModelResources.TouchLibraryUpdateDialog_LocalLibraryDeprecated_DialogMessage
        IsUpdateButtonVisible = False
    End Sub

    Private Sub StartUpdateCommand()
        ' DispatcherHelper.RunAsync queues the send on the UI dispatcher, so the request goes out
        ' after this handler returns; DispatcherHelper must have been initialized first.
        DispatcherHelper.RunAsync(Sub() MessengerInstance.Send(New RequestLibraryUpdateFileTransferMessage()))
    End Sub

    Private Sub UpdateTransferState(progress As Double, state As String)
        ' States are compared with localized resource strings, so the sender must report exactly
        ' that resource text for these branches to trigger.
        If state = My.Resources.ViewModelResources.FileTransferState_Initializing Then
            IsTransferInProgress = True
        ElseIf state = My.Resources.ViewModelResources.FileTransferState_Done OrElse state = My.Resources.ViewModelResources.FileTransferState_Aborted Then
            IsTransferInProgress = False
            IsUpdateButtonVisible = False
            CloseButtonText = My.Resources.ViewModelResources.TouchLibraryUpdateDialog_CloseButtonDone_Content
        End If
        ' Any other state changes only progress and text; for example, progress 0.4 with an
        ' intermediate state leaves IsTransferInProgress as the earlier Initializing message set
        ' it.
        TransferProgress = progress
        ' The state string replaces the dialog text, so after any transfer message the outdated
        ' explanation is no longer shown.
        DialogText = state
    End Sub

End Class
