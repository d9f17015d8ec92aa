' Watches Yukon state changes and turns three connection error states into warning toasts. Each
' toast carries a help button that opens a second toast about joining the device's wifi. It
' registers with the injected messenger on construction and sends both kinds of toast through that
' same messenger.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.Astatine.Yukon

Namespace ViewModels.Device
    Public Class KlondikeWifiViewModel

        Public Sub New(messenger As IMessenger)
            _messenger = messenger
            ' Registered once, in the constructor; this class has no cleanup method that
            ' unregisters it.
            _messenger.Register(Of YukonStateChangedMessage)(Me, AddressOf OnKlondikeStateChanged)
        End Sub

        Private ReadOnly _messenger As IMessenger


        Private Sub OnKlondikeStateChanged(msg As YukonStateChangedMessage)

            ' Only these three states produce a toast. Any other YukonState, including normal
            ' ones, passes without effect.
            Select Case msg.Content
                Case YukonState.ConnectionAbortedError
                    ShowWarningToast(ViewModelResources.Toast_Klondike_ConnectViaWifiFailed_ConnectionAbortedError_Title,
                                     ViewModelResources.Toast_Klondike_ConnectViaWifiFailed_ConnectionAbortedError_Message)
                Case YukonState.NoDevice
                    ShowWarningToast(ViewModelResources.Toast_Klondike_ConnectViaWifiFailed_NoDeviceError_Title,
                                     ViewModelResources.Toast_Klondike_ConnectViaWifiFailed_NoDeviceError_Message)
                Case YukonState.UnknownError
                    ShowWarningToast(ViewModelResources.Toast_Klondike_ConnectViaWifiFailed_UnknownError_Title,
                                     ViewModelResources.Toast_Klondike_ConnectViaWifiFailed_UnknownError_Message)

            End Select
        End Sub

        Private Sub ShowWarningToast(title As String, message As String)
            ' The help callback is passed as a delegate, so the help toast is built only when the
            ' button is used, not when the warning appears.
            Dim toast = New ToastWarning(title, message, Nothing, Nothing,
                                         AddressOf ShowWifiAutoJoinHelpToast,
                                         ViewModelResources.Toast_Klondike_ConnectViaWifiFailed_HelpButton_Text)
            _messenger.Send(Of ShowToastMessage)(New ShowToastMessage(toast))
        End Sub

        Private Sub ShowWifiAutoJoinHelpToast()
            ' Closes only on user confirmation, so the help text stays visible until it is
            ' dismissed.
            Dim toast = New ToastHelp(ViewModelResources.Toast_Klondike_ConnectViaWifiHelp_Title,
                                      ViewModelResources.Toast_Klondike_ConnectViaWifiHelp_Message,
                                      ToastClosingMode.WithUserConfirmation)
            _messenger.Send(Of ShowToastMessage)(New ShowToastMessage(toast))
        End Sub

    End Class
End Namespace
