' Base view model for toast notifications, with a title, text, optional read-only text box content
' and up to three buttons. Each button's RelayCommand hides the toast, sends a CloseToastMessage
' and then runs the caller's callback if one was given. Toasts start hidden, and Show makes them
' visible and, for auto-hide toasts, schedules AutoHide on a FutureTask. A separate constructor
' swaps the primary callback for one taking a string, so the primary button passes on the user's
' typed text. Every constructor chains into the nine-parameter one, which creates the commands.
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace Toast
Public MustInherit Class ToastBase
    Inherits ViewModelBase

    Private ReadOnly _primaryActionCallback As Action
    Private ReadOnly _secondaryActionCallback As Action
    Private ReadOnly _cancelDialogActionCallback As Action
    Private ReadOnly _primaryActionWithUserInputCallback As Action(Of String)
    ''' <summary>
    ''' One instance per toast, created in the constructor and reused by each Show call.
    ''' </summary>
    Private ReadOnly _autoHideTask As FutureTask
    Private ReadOnly _textBoxContent As String
    Private _isVisible As Boolean

    Public Property Title As String
    Public ReadOnly Property Text As String
    Public ReadOnly Property IsAutoHide As Boolean
    ''' <summary>
    ''' True only when IsAutoHide is False, and only the closing-mode constructor can set IsAutoHide
    ''' to True.
    ''' </summary>
    Public ReadOnly Property IsCloseButtonVisible As Boolean
        Get
            Return Not IsAutoHide
        End Get
    End Property
    ''' <summary>
    ''' Read when Show runs, so a later change does not alter a hide already scheduled; only the
    ''' closing-mode constructor sets it, to 3000.
    ''' </summary>
    Public Property AutoHideTimeoutInMilliSeconds As Integer
    Public ReadOnly Property PrimaryActionName As String
    Public ReadOnly Property SecondaryActionName As String
    Public ReadOnly Property CancelDialogActionName As String
    Public ReadOnly Property PrimaryActionCommand As RelayCommand
    Public ReadOnly Property SecondaryActionCommand As RelayCommand
    Public ReadOnly Property CancelDialogActionCommand As RelayCommand
    Public Property IsVisible As Boolean
        Get
            Return _isVisible
        End Get
        Private Set(value As Boolean)
            _isVisible = value
            RaisePropertyChanged(NameOf(IsVisible))
        End Set
    End Property

    Public ReadOnly Property HasText As Boolean
        Get
            Return Not String.IsNullOrEmpty(Text)
        End Get
    End Property

    Public ReadOnly Property HasPrimaryAction As Boolean
        Get
            ' True for either kind of primary callback; the user-input constructor leaves the
            ' plain callback Nothing and sets only the string one.
            Return _primaryActionCallback IsNot Nothing Or _primaryActionWithUserInputCallback IsNot Nothing
        End Get
    End Property
    Public ReadOnly Property HasSecondaryAction As Boolean
        Get
            Return _secondaryActionCallback IsNot Nothing
        End Get
    End Property
    Public ReadOnly Property HasCancelDialogAction As Boolean
        Get
            Return _cancelDialogActionCallback IsNot Nothing
        End Get
    End Property
    Public ReadOnly Property TextBoxContent As String
        Get
            Return _textBoxContent
        End Get
    End Property

    Public ReadOnly Property HasTextBoxContent As Boolean
        Get
            Return Not String.IsNullOrEmpty(_textBoxContent)
        End Get
    End Property

    Public ReadOnly Property HasUserInputTextBox As Boolean
        Get
            Return _primaryActionWithUserInputCallback IsNot Nothing
        End Get
    End Property

    Public Property UserInput As String

    Public Sub New(title As String, text As String, primaryActionCallback As Action, primaryActionName As String, secondaryActionCallback As Action, secondaryActionName As String)
        Me.New(title, text, primaryActionCallback, primaryActionName, secondaryActionCallback, secondaryActionName, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Commands are created even when a callback is Nothing, so every button's command exists and
    ''' still hides the toast.
    ''' </summary>
    Public Sub New(title As String, text As String, primaryActionCallback As Action, primaryActionName As String, secondaryActionCallback As Action, secondaryActionName As String, cancelDialogActionCallback As Action, cancelDialogActionName As String, Optional textBoxContent As String = "")
        Me.Title = title
        _Text = text
        _isVisible = False
        _IsAutoHide = False
        _autoHideTask = New FutureTask()
        _textBoxContent = textBoxContent
        RaisePropertyChanged(NameOf(HasTextBoxContent))

        _primaryActionCallback = primaryActionCallback
        _PrimaryActionName = primaryActionName
        PrimaryActionCommand = New RelayCommand(AddressOf OnExecutePrimaryAction)

        _secondaryActionCallback = secondaryActionCallback
        _SecondaryActionName = secondaryActionName
        SecondaryActionCommand = New RelayCommand(AddressOf OnExecuteSecondaryAction)

        _cancelDialogActionCallback = cancelDialogActionCallback
        _CancelDialogActionName = cancelDialogActionName
        CancelDialogActionCommand = New RelayCommand(AddressOf OnExecuteCancelDialogAction)
    End Sub

    Public Sub New(title As String, text As String, closingMode As ToastClosingMode)
        Me.New(title, text, Nothing, Nothing, Nothing, Nothing)
        ' ToastClosingMode.IsAutoHide is typed Object, hence CBool; AutoHide() gives True with a
        ' 3000 ms timeout, while WithUserConfirmation() keeps a manual toast with a close button.
        _IsAutoHide = CBool(closingMode.IsAutoHide)
        AutoHideTimeoutInMilliSeconds = 3000
    End Sub

    Public Sub New(title As String, primaryActionCallback As Action(Of String), primaryActionName As String, secondaryActionCallback As Action, secondaryActionName As String, cancelDialogActionCallback As Action, cancelDialogActionName As String, userInputDefaultText As String)
        ' Text is empty, so HasText is False; the primary name is kept while the plain primary
        ' callback stays Nothing.
        Me.New(title, "", Nothing, primaryActionName, secondaryActionCallback, secondaryActionName, cancelDialogActionCallback, cancelDialogActionName)
        _primaryActionWithUserInputCallback = primaryActionCallback

        ' Prefills the input; the primary button later passes whatever UserInput holds at that
        ' moment.
        UserInput = userInputDefaultText
    End Sub

    ''' <summary>
    ''' Hides and sends CloseToastMessage before the callback runs, so the toast is already closed
    ''' when the callback executes.
    ''' </summary>
    Private Sub OnExecutePrimaryAction()
        IsVisible = False
        MessengerInstance.Send(Of CloseToastMessage)(New CloseToastMessage)
        ' The string callback takes precedence; with neither set, the button only closes the
        ' toast.
        If HasUserInputTextBox Then
            _primaryActionWithUserInputCallback.Invoke(UserInput)
        ElseIf HasPrimaryAction Then
            _primaryActionCallback.Invoke()
        End If
    End Sub

    Private Sub OnExecuteSecondaryAction()
        IsVisible = False
        MessengerInstance.Send(Of CloseToastMessage)(New CloseToastMessage)
        If HasSecondaryAction Then
            _secondaryActionCallback.Invoke()
        End If
    End Sub

    Private Sub OnExecuteCancelDialogAction()
        IsVisible = False
        MessengerInstance.Send(Of CloseToastMessage)(New CloseToastMessage)
        If HasCancelDialogAction Then
            _cancelDialogActionCallback.Invoke()
        End If
    End Sub

    ''' <summary>
    ''' IsVisible is set before scheduling because AutoHide checks it; each call passes AutoHide to
    ''' the same FutureTask again.
    ''' </summary>
    Public Sub Show()
        IsVisible = True
        If (IsAutoHide) Then
            _autoHideTask.SetTask(AddressOf AutoHide, AutoHideTimeoutInMilliSeconds)
        End If
    End Sub

    Private Sub AutoHide()
        Try
            ' Skips the close if a button already hid the toast, so CloseToastMessage is not sent
            ' twice for it.
            If IsVisible Then
                IsVisible = False
                MessengerInstance.Send(Of CloseToastMessage)(New CloseToastMessage)
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
End Class
End Namespace
