Imports System.Windows
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel

Public Class AutoUpdateAvailableMessageControl
    Private _viewModel As ShowUpdateAvailableMessage = Nothing

    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        ' Register to receive messages indicating when an update is available
        Messenger.Default.Register(Of ShowUpdateAvailableMessage)(Me, AddressOf OnShowUpdateAvailableMessage)
    End Sub


    Private Sub OnShowUpdateAvailableMessage(msg As ShowUpdateAvailableMessage)
        'Store the view and its content to view much later
        _viewModel = msg
        'show message
        Dispatcher.Invoke(Sub()
                              Visibility = Windows.Visibility.Visible
                          End Sub)
    End Sub

    Private Sub CloseMessage()
        Me.Visibility = Windows.Visibility.Collapsed
    End Sub


    Private Sub YesButton_Click(sender As Object, e As RoutedEventArgs) Handles YesButton.Click
        'copy program folder and run updater 
        CType(_viewModel, NotificationMessageAction(Of Integer)).Execute(CInt(MessageBoxResult.Yes))
        CloseMessage()
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        CType(_viewModel, NotificationMessageAction(Of Integer)).Execute(CInt(MessageBoxResult.Cancel))
        CloseMessage()
    End Sub

    Private Sub NoButton_Click(sender As Object, e As RoutedEventArgs) Handles NoButton.Click
        CType(_viewModel, NotificationMessageAction(Of Integer)).Execute(CInt(MessageBoxResult.No))
        CloseMessage()
    End Sub
End Class
