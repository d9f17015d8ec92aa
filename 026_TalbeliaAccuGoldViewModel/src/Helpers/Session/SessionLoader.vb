' Opens saved measurement sessions, either from a given path or from a file the user picks in an
' open dialog. Public entry points check the path, then a private wrapper sends a show-wait-cursor
' message, loads on a background task and sends the hide message in a Finally block. Files
' recognised as Yukon sessions use the Yukon loader, others open as MeasurementSession, and every
' result passes through ItemTypesUpgrader. Failures are logged and rethrown as
' SessionLoaderException carrying the file name.
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Session
Imports Microsoft.Win32
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.YukonAdapters
Imports Talbelia.Devices.CommonTypes
Imports GalaSoft.MvvmLight.Messaging

Namespace Helpers.Session
    Public NotInheritable Class SessionLoader

        Private Shared ReadOnly _log As New Logger("ViewModel.Helpers.SessionLoader")


        ''' <summary>
        ''' Private constructor, so the class is used only through its shared members.
        ''' </summary>
        Private Sub New()
        End Sub


        ''' <summary>
        ''' Returns an empty string when the dialog is cancelled, which OpenSession then treats as
        ''' nothing to load.
        ''' </summary>
        Private Shared Function GetFileName() As String
            Dim openDlg As New OpenFileDialog()
            openDlg.Filter = My.Resources.ViewModelResources.OpenSessionDialogFilter
            openDlg.Title = My.Resources.ViewModelResources.OpenSessionDialogTitle

            Dim result = openDlg.ShowDialog()

            ' ShowDialog returns a nullable Boolean, so only an explicit True counts as a chosen
            ' file.
            If result.HasValue AndAlso result.Value Then
                Return openDlg.FileName
            End If

            Return ""
        End Function

        Private Shared Sub SetWaitCursor()
            Messenger.Default.Send(New ShowWaitCursorMessage())
        End Sub

        Private Shared Sub ResetCursor()
            Messenger.Default.Send(New HideWaitCursorMessage())
        End Sub

        Private Shared Function LoadYukonSession(fileName As String) As MeasurementSession
            Dim loader = New YukonSessionLoader()
            Return loader.Load(fileName)
        End Function

        Private Shared Async Function LoadSessionAsync(fileName As String) As Task(Of MeasurementSession)

            ' Task.Run keeps the file reading off the calling thread while the wait cursor is
            ' shown.
            Return Await Task.Run(Function()
                                      Dim session As MeasurementSession
                                      If YukonSessionLoader.IsYukonSession(fileName) Then
                                          session = LoadYukonSession(fileName)
                                      Else
                                          session = MeasurementSession.Open(fileName)
                                      End If

                                      ' Sessions of both formats are upgraded before any caller
                                      ' sees them.
                                      session = ItemTypesUpgrader.UpgradeSession(session)

                                      Return session
                                  End Function)
        End Function

        Public Shared Async Function OpenJournalSession(filePath As String) As Task(Of JournalSession)
            ' Unlike OpenSession, a blank path returns Nothing without showing a dialog.
            If String.IsNullOrWhiteSpace(filePath) Then
                Return Nothing
            End If

            ' The cast runs inside LoadJournalSession's handler, so a session of another type throws
            ' SessionLoaderException.
            Return Await LoadJournalSession(filePath)
        End Function

        Private Shared Async Function LoadJournalSession(fileName As String) As Task(Of JournalSession)
            Try
                SetWaitCursor()
                Return CType(Await LoadSessionAsync(fileName), JournalSession)
            Catch ex As Exception
                _log.Warn("Error while loading journal session", ex)
                Throw New SessionLoaderException("Error while loading journal session", fileName, ex)
            Finally
                ' Runs on success and failure alike, so the cursor is never left waiting.
                ResetCursor()
            End Try

        End Function

        Public Shared Async Function OpenSession(Optional ByVal filePath As String = "") As Task(Of MeasurementSession)
            Dim fileName = filePath

            ' A blank or omitted path falls back to asking the user.
            If String.IsNullOrWhiteSpace(fileName) Then
                fileName = GetFileName()
            End If

            ' Still blank means the dialog was cancelled, so no session is loaded and no error is
            ' raised.
            If String.IsNullOrWhiteSpace(fileName) Then
                Return Nothing
            End If


            Return Await LoadSession(fileName)
        End Function

        Private Shared Async Function LoadSession(fileName As String) As Task(Of MeasurementSession)
            Try
                SetWaitCursor()
                Return Await LoadSessionAsync(fileName)
            Catch ex As Exception
                _log.Warn("Error while loading session", ex)
                Throw New SessionLoaderException("Error while loading session", fileName, ex)
            Finally
                ResetCursor()
            End Try

        End Function


    End Class
End Namespace
