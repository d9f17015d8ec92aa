Imports GalaSoft.MvvmLight.Messaging
<CLSCompliant(False)>
Public Class WaveDownloadProgressDialog
    Inherits Controls.TrackingMetroWindow

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Every open instance closes on any CloseWaveDownloadProgressDialogMessage sent through
        ' Messenger.Default; the message content is never read.
        Messenger.Default.Register(Of ViewModel.Messages.Navigation.CloseWaveDownloadProgressDialogMessage)(Me, AddressOf OnCloseDialog)
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub OnCloseDialog(message As ViewModel.Messages.Navigation.CloseWaveDownloadProgressDialogMessage)
        Me.Close()
    End Sub

End Class
