' Converts a measurement's alternative waves into tab-separated text in the background and puts
' the result on the clipboard. CopyWaveToClipboard shows the wait cursor, starts a stopwatch and
' launches the asynchronous conversion. The converter then raises either ExportFinished or
' ExportFailed. The handler for either event stops that same stopwatch, logs the elapsed time,
' hides the wait cursor on the UI thread and shows a success or failure toast. The stopwatch field
' is shared between the start call and the handlers, so starting a second copy before the first
' completes replaces it.
Imports GalaSoft.MvvmLight.Messaging
Imports GalaSoft.MvvmLight.Threading
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Converters
Imports Obdedex.MeasurementFramework.Measurement

Public Class WaveClipboardCopier
    Private Shared ReadOnly _log As New Logger
    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below bind to the converter's ExportFailed
    ''' and ExportFinished events.
    ''' </summary>
    Private WithEvents _waveConverter As New MeasurementAlternativeWavesToSeparatedText(vbTab) 'this format is suitable to directly paste in Excel to get nicely separated data

    Private _stopWatch As Stopwatch

    ''' <summary>
    ''' Returns as soon as the conversion has been started, and the clipboard is filled later by
    ''' WaveExportToClipboardFinished.
    ''' </summary>
    Public Sub CopyWaveToClipboard(measurement As SingleMeasurement)
        Messenger.Default.Send(New Messages.ShowWaitCursorMessage)
        _stopWatch = New Stopwatch
        _stopWatch.Start()
        _waveConverter.ConvertAsync(measurement)
    End Sub

    ''' <summary>
    ''' Cursor and toast messages go through CheckBeginInvokeOnUI because this event may be raised
    ''' off the UI thread by the asynchronous conversion.
    ''' </summary>
    Private Sub WaveExportToClipboardFailed(sender As Object, e As Exception) Handles _waveConverter.ExportFailed
        _stopWatch.Stop()
        _log.Log(LogLevel.Debug, "Wave Export to Clipboard finished after " & _stopWatch.Elapsed.ToString)

        _log.Log(LogLevel.Error, "Wave Clipboard Export Error", e)
        DispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                  Messenger.Default.Send(New Messages.HideWaitCursorMessage)
                                                  ShowClipboardPasteFailedMessage()
                                              End Sub)
    End Sub

    Private Sub WaveExportToClipboardFinished(sender As Object, text As String) Handles _waveConverter.ExportFinished
        _stopWatch.Stop()
        _log.Log(LogLevel.Debug, "Wave Export to Clipboard finished after " & _stopWatch.Elapsed.ToString)

        ' The clipboard calls sit inside the Try, so if setting the clipboard throws, the wait
        ' cursor is already hidden and the failure toast replaces the success toast.
        DispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                  Try
                                                      Messenger.Default.Send(New Messages.HideWaitCursorMessage)

                                                      Dim clipboard As New Helpers.ClipboardWrapper
                                                      clipboard.Clear()
                                                      clipboard.SetText(text)
                                                      ShowClipboardPasteSucceededMessage()
                                                  Catch ex As Exception
                                                      _log.Log(LogLevel.Error, "Wave Clipboard Export Error", ex)
                                                      ShowClipboardPasteFailedMessage()
                                                  End Try
                                              End Sub)
    End Sub

    ''' <summary>
    ''' The failure toast stays open until the user confirms it, while the success toast below hides
    ''' by itself.
    ''' </summary>
    Private Shared Sub ShowClipboardPasteFailedMessage()
        Dim toast = New Toast.ToastFail(My.Resources.ViewModelResources.Toast_WaveExportFailed_Title,
                                        My.Resources.ViewModelResources.Toast_WaveExportFailed_Message,
                                        ViewModel.Toast.ToastClosingMode.WithUserConfirmation())
        Dim message As New Messages.ShowToastMessage(toast)
        Messenger.Default.Send(message)
    End Sub

    Private Shared Sub ShowClipboardPasteSucceededMessage()
        Dim toast = New Toast.ToastSuccess(My.Resources.ViewModelResources.Toast_WaveExportSucceeded_Title,
                                           My.Resources.ViewModelResources.Toast_WaveExportSucceeded_Message,
                                           ViewModel.Toast.ToastClosingMode.AutoHide())
        Dim message As New Messages.ShowToastMessage(toast)
        Messenger.Default.Send(message)
    End Sub
End Class
