' Shows the application info window and closes it when any sender posts a
' CloseApplicationInfoDialogMessage on the shared default messenger, so code elsewhere can dismiss
' it without holding the window.
Imports Obdedex.BuildingBlocks.Tracking
Imports Obdedex.LogWrapper

Imports Talbelia.AccuGold.UI.Controls

Imports GalaSoft.MvvmLight.Messaging

Imports Talbelia.AccuGold.ViewModel.Messages.Navigation

<CLSCompliant(False)>
   Partial Public Class ApplicationInfoDialog
       Inherits TrackingMetroWindow

#Region "Construction"

       Public Sub New()
           InitializeComponent()
           Messenger.Default.Register(Of CloseApplicationInfoDialogMessage)(Me, AddressOf OnCloseDialog)
       End Sub

#End Region

#Region "CloseDialog"

       Private Sub OnCloseDialog(ByVal message As CloseApplicationInfoDialogMessage)
           Me.Close()
       End Sub

#End Region

End Class
