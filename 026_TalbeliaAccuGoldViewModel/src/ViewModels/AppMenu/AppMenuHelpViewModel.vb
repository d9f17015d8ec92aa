' Backs a Help menu with three commands: open the manual, show the usage-statistics dialog and
' start the activation wizard. Each command is a menu-action object built in the constructor from
' a process starter or a message type, a callback and a name string. Failures to open the manual
' are logged and shown as a warning toast that needs user confirmation.
Imports System.Globalization
Imports System.Windows.Input
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Helpers
Namespace ViewModels.AppMenu
    Public Class AppMenuHelpViewModel
        Inherits ViewModelBase

        Private Shared ReadOnly Log As New Logger()
        Private ReadOnly _processStarter As IStartAProcess
        Private _websiteAccessor As Update.WebsiteAccessor

        Public ReadOnly Property OpenManualCommand As ICommand
        Public ReadOnly Property ShowUsageStatisticsDialogCommand As ICommand
        Public ReadOnly Property ShowActivationWizardCommand As ICommand

        Public ReadOnly Property WebsiteAccessor As Update.WebsiteAccessor
            Get
                Return _websiteAccessor
            End Get
        End Property

        Public Sub New(messenger As IMessenger)
            ' Without an injected starter, a new ProcessStarter is used.
            Me.New(messenger, New ProcessStarter())
        End Sub

        Public Sub New(messenger As IMessenger, processStarter As IStartAProcess)
            MyBase.New(messenger)

            _processStarter = processStarter
            _websiteAccessor = New Update.WebsiteAccessor()
            ' The callback does nothing; exceptions go to HandleExceptionsFromFileOpening.
            OpenManualCommand = New OpenManualFileMenuAction(_processStarter, Sub()
                                                                                  Return
                                                                              End Sub, AddressOf HandleExceptionsFromFileOpening, "OpenManual")
            ' Passes SendCloseMenuMessage as its callback, while the activation-wizard action
            ' below gets an empty one.
            ShowUsageStatisticsDialogCommand = New SendMessageMenuAction(Of Messages.Navigation.ShowUsageStatisticsDialogMessage)(AddressOf SendCloseMenuMessage, "OpenUsageStatisticsDialog")
            ShowActivationWizardCommand = New SendMessageMenuAction(Of Messages.Navigation.StartActivationWizardMessage)(Sub()
                                                                                                                            Return
                                                                                                                        End Sub, "OpenActivationWizard")
        End Sub

        ''' <summary>
        ''' Sends the close request on the default messenger, not on the instance given to the
        ''' constructor.
        ''' </summary>
        Private Shared Sub SendCloseMenuMessage()
            Messenger.Default.Send(New Messages.Navigation.CloseMenuMessage())
        End Sub

        Private Shared Sub HandleExceptionsFromFileOpening(ex As Exception)
            Log.Error("Could not open target.", ex)

            Dim warningMessage = String.Format(CultureInfo.CurrentCulture, My.Resources.ViewModelResources.Toast_Menu_OpenTargetError, ex.Message)
            Dim warningToast As New Toast.ToastWarning(warningMessage, Toast.ToastClosingMode.WithUserConfirmation())
            Dim message = New Messages.ShowToastMessage(warningToast)
            Messenger.Default.Send(Of Messages.ShowToastMessage)(message)
        End Sub

    End Class
End Namespace
