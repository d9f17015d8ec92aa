' Backs the Help menu with three commands, all built in the constructor from menu-action objects.
' Opening the manual goes through the injected process starter, and failures are logged and shown
' as a warning toast. The usage-statistics action sends ShowUsageStatisticsDialogMessage and
' passes SendCloseMenuMessage as its callback, so a CloseMenuMessage goes out on the default
' messenger. The activation-wizard action passes a no-op callback.
Imports System.Globalization
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging
Imports GalaSoft.MvvmLight.Threading
Imports System.Windows.Input
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Update
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Toast

Namespace ViewModels.AppMenu
    Public Class MenuBarHelpViewModel
        Inherits ViewModelBase

        Private Shared ReadOnly Log As Logger = New Logger()

        Private ReadOnly _processStarter As IStartAProcess

        Public ReadOnly Property OpenManualCommand As ICommand
        Public ReadOnly Property ShowUsageStatisticsDialogCommand As ICommand
        Public ReadOnly Property ShowActivationWizardCommand() As ICommand


        Private _websiteAccessor As WebsiteAccessor
        Public ReadOnly Property WebsiteAccessor As WebsiteAccessor
            Get
                Return _websiteAccessor
            End Get
        End Property

        ''' <summary>
        ''' Supplies a default ProcessStarter for callers that do not inject one.
        ''' </summary>
        Public Sub New(messenger As IMessenger)
            Me.New(messenger, New ProcessStarter)
        End Sub

        Public Sub New(messenger As IMessenger, processStarter As IStartAProcess)
            MyBase.New(messenger)
            _processStarter = processStarter
            _websiteAccessor = New WebsiteAccessor()

            ' The close callback is a no-op; errors are routed to HandleExceptionsFromFileOpening.
            _OpenManualCommand = New OpenManualFileMenuAction(processStarter, Sub() Return, AddressOf HandleExceptionsFromFileOpening, "OpenManual")
            _ShowUsageStatisticsDialogCommand = New SendMessageMenuAction(Of ShowUsageStatisticsDialogMessage)(AddressOf SendCloseMenuMessage, "OpenUsageStatisticsDialog")
            _ShowActivationWizardCommand = New SendMessageMenuAction(Of StartActivationWizardMessage)(Sub() Return, "OpenActivationWizard")
        End Sub

        ''' <summary>
        ''' Sent through Messenger.Default, not the injected messenger.
        ''' </summary>
        Private Shared Sub SendCloseMenuMessage()
            Messenger.Default.Send(New CloseMenuMessage())
        End Sub

        ''' <summary>
        ''' Logs the failure, then sends a warning toast that embeds ex.Message and needs user
        ''' confirmation to close.
        ''' </summary>
        Private Shared Sub HandleExceptionsFromFileOpening(ex As Exception)
            Log.Error("Could not open target.", ex)
            Dim text As String = String.Format(CultureInfo.CurrentCulture, My.Resources.ViewModelResources.Toast_Menu_OpenTargetError, ex.Message)
            Dim message As ShowToastMessage = New ShowToastMessage(New ToastWarning(text, ToastClosingMode.WithUserConfirmation()))
            Messenger.Default.Send(message)
        End Sub

    End Class

End Namespace
