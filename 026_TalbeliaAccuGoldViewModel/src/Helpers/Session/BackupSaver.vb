' Detects leftover backup files for a measurement session and asks the user what to do with them.
' InitBackupSaverAndCheckForUnsavedMeasurements creates the BackupAutoSaver once and counts
' candidate files. When there are any, it sends a warning toast through the MvvmLight Messenger
' whose buttons restore the backups into the session, delete every file in the backup directory,
' or leave them alone. Restored measurements reach the caller through the stored delegate.
' Failures are logged and shown as error toasts, and wait-cursor messages bracket the restore.
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Session
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast

Namespace Helpers.Session
    Friend Class BackupSaver

        Private Shared ReadOnly Log As New Logger("Talbelia.AccuGold.ViewModel.BackupSaver")
        Private _backupSaver As BackupAutoSaver
        ''' <summary>
        ''' Callback that receives the restored measurements; it is replaced on every init call,
        ''' even when the saver already exists.
        ''' </summary>
        Private _measurementBackupsFoundDelegate As Action(Of IEnumerable(Of SingleMeasurement))

        Protected ReadOnly Property BackupAutoSaver As BackupAutoSaver
            Get
                Return _backupSaver
            End Get
        End Property

        Public Overridable Sub InitBackupSaverAndCheckForUnsavedMeasurements(currentSession As MeasurementSession, measurementBackupsFoundDelegate As Action(Of IEnumerable(Of SingleMeasurement)))
            Me._measurementBackupsFoundDelegate = measurementBackupsFoundDelegate
            ' The saver is created only once and needs a session, so a second call or a Nothing
            ' session skips the backup check, but the delegate stored above is still updated.
            If BackupAutoSaver IsNot Nothing OrElse currentSession Is Nothing Then
                Return
            End If
            _backupSaver = New BackupAutoSaver(currentSession)
            Dim numberOfFiles = BackupAutoSaver.HowManyFilesAreThereThatCouldBeBackups()
            HandleFoundMeasurements(numberOfFiles)
        End Sub

        Public Overridable Sub SetSession(session As MeasurementSession)
            ' Before initialization there is no saver, so the session change is dropped.
            If Not BackupAutoSaver Is Nothing Then
                BackupAutoSaver.Session = session
            End If
        End Sub

        Private Sub HandleFoundMeasurements(numberOfFiles As Integer)
            ' A count of zero or less shows no dialog.
            If numberOfFiles <= 0 Then
                Return
            End If

            Dim title = My.Resources.ViewModelResources.BackupSaver_WarningDialog_Title
            Dim body = String.Format(My.Resources.ViewModelResources.BackupSaver_WarningDialog_Body, numberOfFiles)
            Dim primaryAction = Sub() TryLoadBackupFiles()
            Dim primaryButtonCaption = My.Resources.ViewModelResources.BackupSaver_WarningDialog_PrimaryButton_Title
            Dim secondaryAction = Sub() DeleteFilesInBackupDirectory()
            Dim secondaryButtonCaption = My.Resources.ViewModelResources.BackupSaver_WarningDialog_SecondaryButton_Title
            ' Dismissing does nothing, so the backup files stay on disk untouched.
            Dim cancelAction = Sub()
                                   ' allow to ignore the files in backup folder.
                               End Sub
            Dim cancelButtonCaption = My.Resources.ViewModelResources.BackupSaver_WarningDialog_CancelButton_Title
            Dim toast = New ToastWarning(title, body, primaryAction, primaryButtonCaption, secondaryAction, secondaryButtonCaption, cancelAction, cancelButtonCaption)
            Dim message = New ShowToastMessage(toast)
            Messenger.Default.Send(message)
        End Sub

        Private Sub TryLoadBackupFiles()
            Try
                SetWaitCursor()
                ' The restore runs in the callback handed to CheckForOldMeasurements: the saver
                ' appends the old measurements to the session, and they are then passed to the
                ' stored delegate, which may be Nothing.
                BackupAutoSaver.CheckForOldMeasurements(
                    Sub(e)
                        Dim restoredMeasurements = RestoreMeasurements()
                        _measurementBackupsFoundDelegate?.Invoke(restoredMeasurements)
                    End Sub)
            Catch ex As AggregateException
                Log.Error("Error during restoring of backup measurements", ex)
                Dim message = AggreagteErrorMessages(ex)
                SendShowErrorToastMessage(My.Resources.ViewModelResources.Toast_SessionBackup_MultipleRestoreErrors_Title, message)
            Catch ex As Exception
                Log.Error("Error during restoring of backup measurements", ex)
                SendShowErrorToastMessage(My.Resources.ViewModelResources.Toast_SessionBackup_RestoreError_Title, ex.Message)
            Finally
                ' Runs on success and on failure, so the wait cursor requested above is always
                ' hidden again.
                ResetWaitCursor()
            End Try
        End Sub

        ''' <summary>
        ''' Joins the inner messages, each followed by CRLF, so inner errors A and B give "A", CRLF,
        ''' "B", CRLF; with no inner exceptions the result is an empty string.
        ''' </summary>
        Private Shared Function AggreagteErrorMessages(ex As AggregateException) As String
            Dim message = ""
            For Each inner In ex.InnerExceptions
                message &= inner.Message & vbCrLf
            Next
            Return message
        End Function

        Private Shared Sub SendShowErrorToastMessage(title As String, body As String)
            Dim toast = New ToastFail(title, body, ToastClosingMode.WithUserConfirmation())
            Dim message = New ShowToastMessage(toast)
            Messenger.Default.Send(message)
        End Sub


        Private Shared Sub SetWaitCursor()
            Messenger.Default.Send(New ShowWaitCursorMessage())
        End Sub

        Private Shared Sub ResetWaitCursor()
            Messenger.Default.Send(New HideWaitCursorMessage())
        End Sub

        Private Function RestoreMeasurements() As IEnumerable(Of SingleMeasurement)
            Return BackupAutoSaver.GetAndAppendOldMeasurementsToSession()
        End Function

        Private Sub DeleteFilesInBackupDirectory()
            ' Only files directly in the backup directory are deleted, and subfolders are left. An
            ' IOException on one file is logged and the loop moves on, while other exception types
            ' end the loop and propagate.
            For Each filePath In IO.Directory.GetFiles(BackupAutoSaver.BackupDirectory)
                Try
                    IO.File.Delete(filePath)
                    Log.Info("File deleted in backup directory: " & filePath)
                Catch ex As IO.IOException
                    Log.Warn("Could not delete file in backup directory: " & filePath, ex)
                End Try
            Next
        End Sub

        Public Overridable Sub ClearOnCleanExit()
            ' Points the saver at a fresh empty session instead of the current one, and does
            ' nothing if no saver was created.
            SetSession(New MeasurementSession())
        End Sub

    End Class
End Namespace
