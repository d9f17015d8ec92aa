' Saves measurement sessions to disk, either silently under the session's own file name or after
' asking the user through a Yes/No/Cancel box and a Save As dialog. Every save path ends in
' TrySaveSession, which shows a wait cursor through the default messenger, runs the blocking save
' on a thread-pool task and hides the cursor again in its Finally block. Exceptions from the save
' are caught and turned into failure toasts, with dedicated texts when a
' MeasurementSessionException wraps an out-of-memory or missing-raw-data error. The public methods
' return True when the save succeeded or the caller may go on, and False on cancel or failure. For
' ".rawgold3" targets, SaveSession also passes SaveAs a collection that pairs each measurement's
' raw data file with an exposure prefix.
Imports System.IO
Imports System.IO.Abstractions
Imports System.Runtime.CompilerServices
Imports System.Threading.Tasks
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Session
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports GalaSoft.MvvmLight.Messaging
Imports Microsoft.Win32
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Helpers.Session


    ''' <summary>
    ''' Holds only shared members, and the private constructor keeps it from being instantiated.
    ''' </summary>
    Public NotInheritable Class SessionSaver
        Private Sub New()
        End Sub

        ''' <summary>
        ''' DefaultButton3 makes Cancel the default button, so pressing Enter neither saves nor
        ''' discards changes.
        ''' </summary>
        Private Shared Function UserWantsToSaveSessionOrCancel() As MsgBoxResult
            Return MsgBox(ViewModelResources.SaveConfirmationDialogBody,
                          MsgBoxStyle.Question + MsgBoxStyle.DefaultButton3 + MsgBoxStyle.YesNoCancel,
                          ViewModelResources.SaveConfirmationDialogTitle)
        End Function

        ''' <summary>
        ''' Blank names return False without touching the disk. If FileInfo throws on a malformed
        ''' path, a failure toast is shown and False is returned, so callers fall back to the Save
        ''' As dialog.
        ''' </summary>
        Private Shared Function FileExists(fileName As String) As Boolean
            If String.IsNullOrWhiteSpace(fileName) Then
                Return False
            End If

            Try
                Dim fileInfo = New FileInfo(fileName)
                Return fileInfo.Exists
            Catch ex As Exception
                ShowSaveFailedMessage(ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' A null result, from a dialog closed without a decision, counts as a cancel just like
        ''' False. Only an explicit True lets the save go ahead.
        ''' </summary>
        Private Shared Function SaveFileDialogWasCanceled(result As Boolean?) As Boolean
            Return Not result.HasValue OrElse Not result.Value
        End Function

        ''' <summary>
        ''' The proposed name goes through ConvertWhenYukonOrLegacySession before the dialog shows
        ''' it.
        ''' </summary>
        Private Shared Function CreateSaveFileDialog(proposedFileName As String) As SaveFileDialog
            Return New SaveFileDialog With {
                .Filter = ViewModelResources.SaveSessionDialogFilter,
                .Title = ViewModelResources.SaveSessionDialogTitle,
                .FileName = FileExtensionConverter.ConvertWhenYukonOrLegacySession(proposedFileName)
            }
        End Function

        ''' <summary>
        ''' Runs synchronously on a worker thread started by SaveSessionAsync. Exceptions are not
        ''' caught here and reach TrySaveSession through the Await.
        ''' </summary>
        Private Shared Sub SaveSession(fileSystem As IFileSystem, session As MeasurementSession, fileName As String)
            ' The conversion comes before the extension check, so EndsWith tests the converted
            ' name. The test is case-sensitive, so only a lowercase ".rawgold3" gets the raw data
            ' collection.
            fileName = FileExtensionConverter.ConvertWhenLegacySession(fileName)

            ' Stays Nothing for every other format, and SaveAs then receives Nothing.
            Dim collections As Dictionary(Of String, List(Of Tuple(Of String, String))) = Nothing
            If fileName.EndsWith(".rawgold3") Then
                Dim rawDataCollection As New List(Of Tuple(Of String, String))
                ' Adds one tuple per measurement, in collection order. A missing item yields an
                ' empty string rather than skipping the entry, so the list length always equals
                ' the measurement count.
                For Each measurement As SingleMeasurement In session.Measurements.Items
                    Dim rawDataFileName As String = GetRawDataFileNameWithFullPath(measurement)
                    Dim rawDataPrefix As String = GetRawDataPrefixFromMeasurementIndex(measurement)
                    rawDataCollection.Add(New Tuple(Of String, String)(rawDataFileName, rawDataPrefix))
                Next

                collections = New Dictionary(Of String, List(Of Tuple(Of String, String))) From {
                    {"RawDataCollection", rawDataCollection}
                }
            End If

            session.SaveAs(fileSystem, fileName, collections)
        End Sub

        ''' <summary>
        ''' Returns an empty string when the measurement is Nothing or lacks a raw data file name
        ''' item. Otherwise it returns the string result of the first such item.
        ''' </summary>
        Private Shared Function GetRawDataFileNameWithFullPath(measurement As SingleMeasurement) As String
            If measurement Is Nothing OrElse Not measurement.MeasurementItemCollection.Contains(ItemTypes.RawDataFileName) Then
                Return ""
            End If

            Dim rawDataFileNameItem As MeasurementItem = measurement.MeasurementItemCollection.Items(ItemTypes.RawDataFileName).First
            Dim rawDataFileNameValue As ValueOfString = TryCast(rawDataFileNameItem.Result, ValueOfString)

            Return rawDataFileNameValue.Data
        End Function

        ''' <summary>
        ''' Uses the first hierarchical index item. A Data value of "3" yields "exposure3", and a
        ''' missing item yields an empty string with no "exposure" text.
        ''' </summary>
        Private Shared Function GetRawDataPrefixFromMeasurementIndex(measurement As SingleMeasurement) As String
            If measurement Is Nothing OrElse Not measurement.MeasurementItemCollection.Contains(StandardItemTypes.MeasurementHierarchicalIndex) Then
                Return ""
            End If

            Dim measurementIndexItem As MeasurementItem = measurement.MeasurementItemCollection.Items(StandardItemTypes.MeasurementHierarchicalIndex).First
            Dim measurementIndexValue As ValueOfString = TryCast(measurementIndexItem.Result, ValueOfString)

            Return "exposure" & measurementIndexValue.Data
        End Function

        ''' <summary>
        ''' Checks the specific causes first. Anything else, including subclasses of
        ''' MeasurementSessionException, gets the generic toast carrying the exception's message.
        ''' </summary>
        Private Shared Sub HandleExceptions(exception As Exception)
            If IsOutOfMemoryException(exception) Then
                ShowSaveFailedWithOutOfMemory()
            ElseIf IsRawDataNotFoundException(exception) Then
                ShowSaveFailedWithNoRawDataFoundMessage()
            Else
                ShowSaveFailedMessage(exception)
            End If
        End Sub

        Private Shared Function IsOutOfMemoryException(exception As Exception) As Boolean
            ' Compares exact runtime types with Is instead of TypeOf, so types derived from either
            ' exception class do not match.
            Return exception.[GetType]() Is GetType(MeasurementSessionException) AndAlso exception.InnerException IsNot Nothing AndAlso exception.InnerException.GetType() Is GetType(OutOfMemoryException)
        End Function

        Private Shared Function IsRawDataNotFoundException(exception As Exception) As Boolean
            Return exception.[GetType]() Is GetType(MeasurementSessionException) AndAlso exception.InnerException IsNot Nothing AndAlso exception.InnerException.GetType() Is GetType(RawDataNotFoundException)
        End Function

        ''' <summary>
        ''' Every failure toast stays open until the user confirms it.
        ''' </summary>
        Private Shared Sub ShowSaveFailedWithOutOfMemory()
            Dim toast As ToastFail = New ToastFail(ViewModelResources.ErrorMessageFileSaveFailedMemory, ToastClosingMode.WithUserConfirmation)
            Messenger.Default.Send(New ShowToastMessage(toast))
        End Sub

        Private Shared Sub ShowSaveFailedWithNoRawDataFoundMessage()
            Dim toast As ToastFail = New ToastFail(ViewModelResources.ErrorMessageFileSaveFailedNoRawData, ToastClosingMode.WithUserConfirmation)
            Messenger.Default.Send(New ShowToastMessage(toast))
        End Sub

        Private Shared Sub ShowSaveFailedMessage(ex As Exception)
            ' Puts the exception text on a new line below the generic failure text.
            Dim toast As ToastFail = New ToastFail(ViewModelResources.ErrorMessageFileSaveFailed + vbCrLf + ex.Message, ToastClosingMode.WithUserConfirmation)
            Messenger.Default.Send(New ShowToastMessage(toast))
        End Sub

        ''' <summary>
        ''' Paired with ResetCursor, which TrySaveSession calls in Finally so the cursor is hidden
        ''' even when the save throws.
        ''' </summary>
        Private Shared Sub SetWaitCursor()
            Messenger.Default.Send(New ShowWaitCursorMessage(ViewModelResources.MessageSaveInProgress))
        End Sub

        Private Shared Sub ResetCursor()
            Messenger.Default.Send(New HideWaitCursorMessage())
        End Sub

        ''' <summary>
        ''' success becomes True only after the awaited save completes without an exception. A
        ''' failure shows a toast and returns False instead of rethrowing.
        ''' </summary>
        Private Shared Async Function TrySaveSession(fileSystem As IFileSystem, session As MeasurementSession, fileName As String) As Task(Of Boolean)
            Dim success As Boolean = False

            Try
                SetWaitCursor()

                Await SaveSessionAsync(fileSystem, session, fileName)

                success = True
            Catch ex As Exception
                HandleExceptions(ex)
            Finally
                ResetCursor()
            End Try

            Return success
        End Function

        ''' <summary>
        ''' Task.Run moves the blocking SaveAs off the calling thread. Any exception inside it is
        ''' rethrown at the Await in TrySaveSession.
        ''' </summary>
        Private Shared Async Function SaveSessionAsync(fileSystem As IFileSystem, session As MeasurementSession, fileName As String) As Task
            Await Task.Run(Sub() SaveSession(fileSystem, session, fileName))
        End Function

        ''' <summary>
        ''' Saves under the session's current FileName without any dialog, and only when
        ''' SessionHasChanged is set. An unchanged or Nothing session returns False even though
        ''' nothing failed.
        ''' </summary>
        Public Shared Async Function SaveSilentlyAsync(fileSystem As IFileSystem, session As JournalSession) As Task(Of Boolean)
            Dim success As Boolean = False

            Try
                If session IsNot Nothing AndAlso session.SessionHasChanged Then
                    success = Await TrySaveSession(fileSystem, session, session.FileName)
                End If
            Catch ex As Exception
                ShowSaveFailedMessage(ex)
            End Try

            Return success
        End Function

        ''' <summary>
        ''' Same as SaveSilentlyAsync but ignores SessionHasChanged, so any non-null session is
        ''' written.
        ''' </summary>
        Public Shared Async Function ForceSaveSilentlyAsync(fileSystem As IFileSystem, session As JournalSession) As Task(Of Boolean)
            Dim success As Boolean = False

            Try
                If session IsNot Nothing Then
                    success = Await TrySaveSession(fileSystem, session, session.FileName)
                End If
            Catch ex As Exception
                ShowSaveFailedMessage(ex)
            End Try

            Return success
        End Function

        ''' <summary>
        ''' Returns whether the caller may continue, for example with closing the session. A Nothing
        ''' or unchanged session proceeds without a prompt. Yes proceeds only if the save succeeds,
        ''' so a cancelled dialog or a failed save blocks the caller just like Cancel.
        ''' </summary>
        Public Shared Async Function AskForStudySavingIfNecessaryAsync(fileSystem As IFileSystem, session As MeasurementSession) As Task(Of Boolean)
            Dim proceed As Boolean

            If session IsNot Nothing AndAlso session.SessionHasChanged Then
                Select Case UserWantsToSaveSessionOrCancel()
                    Case MsgBoxResult.Yes
                        proceed = Await SaveSessionOrCancelAsync(fileSystem, session)
                    Case MsgBoxResult.No
                        proceed = True
                    Case MsgBoxResult.Cancel
                        proceed = False
                    ' MsgBox with YesNoCancel returns one of the three cases above, and any other
                    ' result is treated like No.
                    Case Else
                        proceed = True
                End Select
            Else
                proceed = True
            End If

            Return proceed
        End Function

        ''' <summary>
        ''' Uses a real FileSystem. The overload taking IFileSystem lets callers supply their own
        ''' file system.
        ''' </summary>
        Public Shared Async Function SaveSessionOrCancelAsync(session As MeasurementSession) As Task(Of Boolean)
            Return Await SaveSessionOrCancelAsync(New FileSystem, session)
        End Function

        Public Shared Async Function SaveSessionOrCancelAsync(fileSystem As IFileSystem, session As MeasurementSession) As Task(Of Boolean)
            ' Existence of the converted name decides between saving under it and asking for a new
            ' name. A blank or unreadable path counts as missing, so the Save As dialog opens,
            ' possibly after a failure toast from FileExists.
            If FileExists(FileExtensionConverter.ConvertWhenYukonSession(session.FileName)) Then
                Return Await TrySaveSession(fileSystem, session, FileExtensionConverter.ConvertWhenYukonSession(session.FileName))
            Else
                Return Await SaveSessionAsOrCancelAsync(fileSystem, session)
            End If
        End Function

        Public Shared Async Function SaveSessionAsOrCancelAsync(session As MeasurementSession, Optional targetFileName As String = "") As Task(Of Boolean)
            Return Await SaveSessionAsOrCancelAsync(New FileSystem, session, targetFileName)
        End Function

        ''' <summary>
        ''' An empty or Nothing target opens the dialog with a name from SessionFileNameProposer. A
        ''' non-empty target is saved directly without checking whether it exists.
        ''' </summary>
        Public Shared Async Function SaveSessionAsOrCancelAsync(fileSystem As IFileSystem, session As MeasurementSession, Optional targetFileName As String = "") As Task(Of Boolean)
            Dim fileName As String = targetFileName

            If String.IsNullOrEmpty(targetFileName) Then
                Dim saveDialog As SaveFileDialog = CreateSaveFileDialog(SessionFileNameProposer.GetNewFileName(session))

                If SaveFileDialogWasCanceled(saveDialog.ShowDialog()) Then
                    Return False
                End If

                fileName = saveDialog.FileName
            End If

            ' The chosen name is passed on unchanged, and SessionSaver applies the legacy
            ' extension conversion inside SaveSession.
            Return Await TrySaveSession(fileSystem, session, fileName)
        End Function
    End Class
End Namespace
