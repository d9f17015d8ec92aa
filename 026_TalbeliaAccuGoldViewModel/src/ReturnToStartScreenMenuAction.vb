' A menu action that sends ShowStartScreenMessage and is enabled only while the device connection
' is offline. It follows DeviceConnectionStateChangedMessage on the default messenger and raises
' CanExecuteChanged through the dispatcher after each change.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Devices
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device
Imports Talbelia.AccuGold.ViewModel.Messages

''' <summary>
''' ReturnToStartScreenMenuAction extends SendMessageMenuAction with disable on MeasurementDevice connected
''' </summary>
Public Class ReturnToStartScreenMenuAction
    Inherits SendMessageMenuAction(Of ShowStartScreenMessage)

    ''' <summary>
    ''' Starts True, so the action is enabled before any connection-state message has been received.
    ''' </summary>
    Private _canReturnToStartScreen As Boolean = True

    Public Sub New(callBefore As Action, actionName As String)
        MyBase.New(callBefore, actionName)
        Messenger.Default.Register(Of DeviceConnectionStateChangedMessage)(Me, AddressOf OnDeviceConnectionStateChangedMessage)
    End Sub

    Private Sub OnDeviceConnectionStateChangedMessage(msg As DeviceConnectionStateChangedMessage)
        ' Only ConnectionStatus.Offline enables the action. Any other status, including
        ' intermediate ones, disables it.
        _canReturnToStartScreen = msg.Content = ConnectionStatus.Offline
        DispatcherHelper.DispatchInvokeIfNecessary(Sub() RaiseCanExecuteChanged())
    End Sub

    Protected Overrides Function InternalCanExecute(parameter As Object) As Boolean
        Return _canReturnToStartScreen
    End Function

End Class
