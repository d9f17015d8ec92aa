Imports GalaSoft.MvvmLight.Messaging


Namespace Messages.Navigation

  ''' <summary>
  ''' With this message the UI can be instructed to show the dialog with the wave download progress information
  ''' </summary>
  Public Class ShowWaveDownloadProgressDialogMessage


  End Class
End Namespace
