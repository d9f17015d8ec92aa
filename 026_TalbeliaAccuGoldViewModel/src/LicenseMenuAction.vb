' A menu action that sends a message of type T and is enabled only while no device is measuring.
' It listens on the default messenger for DeviceIsMeasuringMessage, stores the negated flag, and
' raises CanExecuteChanged on the dispatcher so the UI updates from any thread.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Devices
Imports Talbelia.AccuGold.ViewModel.Messages

''' <summary>
''' LicenseMenuAction extends SendMessageMenuAction with a measurement lock 
''' </summary>
Public Class LicenseMenuAction(Of T As {New, MessageBase})
    Inherits SendMessageMenuAction(Of T)

    ''' <summary>
    ''' Starts False, so the action stays disabled until the first DeviceIsMeasuringMessage arrives
    ''' with Content False.
    ''' </summary>
    Private _canDoLicensing As Boolean

    Public Sub New(callBefore As Action, actionName As String)
        MyBase.New(callBefore, actionName)
        Messenger.Default.Register(Of DeviceIsMeasuringMessage)(Me, AddressOf OnDeviceIsMeasuring)
    End Sub

    Protected Overrides Function InternalCanExecute(parameter As Object) As Boolean
        Return _canDoLicensing
    End Function

    Private Sub OnDeviceIsMeasuring(msg As DeviceIsMeasuringMessage)
        _canDoLicensing = Not msg.Content
        DispatcherHelper.DispatchInvokeIfNecessary(Sub() RaiseCanExecuteChanged())
    End Sub

End Class
