' Shows an update-available prompt whenever a ShowUpdateAvailableMessage arrives through the
' default MVVM Light messenger. The prompt sends the user's Yes, No or Cancel choice back to that
' message. The control keeps the received message in a field and uses it as the target for its
' buttons. Because of this, the buttons depend on a message having been received first.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Messages
Imports System.Windows

Public Class AutoUpdateAvailableMessageControl

    Public Sub New()
        InitializeComponent()
        ' Registering with Me as the recipient ties the subscription to this control instance.
        Messenger.Default.Register(Of ShowUpdateAvailableMessage)(Me, AddressOf OnShowUpdateAvailableMessage)
    End Sub

    Private _viewModel As ShowUpdateAvailableMessage

    Private Sub OnShowUpdateAvailableMessage(msg As ShowUpdateAvailableMessage)
        _viewModel = msg

        ' Dispatcher.Invoke runs the visibility change on the control's own thread and waits for
        ' it to finish, and it also asks the app menu to close.
        Me.Dispatcher.Invoke(
            Sub()
                Visibility = System.Windows.Visibility.Visible
                Messenger.Default.Send(Of CloseAppMenuMessage)(New CloseAppMenuMessage())
            End Sub)

    End Sub

    Private Sub CloseMessage()
        Visibility = System.Windows.Visibility.Hidden
    End Sub

    Private Sub YesButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles YesButton.Click
        ' Each button forwards its result before it hides the prompt. Hidden keeps the control's
        ' layout space, unlike Collapsed.
        _viewModel.Execute(MsgBoxResult.Yes)
        CloseMessage()
    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles CancelButton.Click
        _viewModel.Execute(MsgBoxResult.Cancel)
        CloseMessage()
    End Sub

    Private Sub NoButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles NoButton.Click
        _viewModel.Execute(MsgBoxResult.No)
        CloseMessage()
    End Sub
End Class
