Imports GalaSoft.MvvmLight.Messaging
Namespace Messages.Navigation

  ''' <summary>
  ''' This message is standing for closing the dialog with the wave download progress information
  ''' </summary>
  Public Class CloseWaveDownloadProgressDialogMessage


  End Class
End Namespace
