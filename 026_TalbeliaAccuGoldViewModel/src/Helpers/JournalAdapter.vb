' Relays messenger traffic between the journal index, the session loader and the view models. Each
' registered message type maps to one handler, which calls the index or loader and then reports
' back by sending result messages. Most handlers that change the index finish with
' UpdateJournalModel, which re-reads every entry and pushes a freshly sorted list. The open
' session is handled differently: its id is fetched through a query message, and exports or title
' edits of it go through its owner rather than straight to the index.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Session
Imports Talbelia.AccuGold.ViewModel.Helpers.Session
Imports Talbelia.AccuGold.ViewModel.ViewModels.Journal

Namespace Helpers

''' <summary>
''' This class sits in between the Journal engine and the UI. It is responsible to migrate messages between the previously mentioned parts using the Messanger pattern Mvvm provides from MvvmLight.
''' </summary>
Public Class JournalAdapter
    Private Shared ReadOnly Log As New Obdedex.LogWrapper.Logger
    Private ReadOnly _messenger As IMessenger
    Private ReadOnly _journalIndex As Journal.IJournalIndex
    Private ReadOnly _sessionLoader As ISessionLoaderWrapper

    Public Sub New(messenger As IMessenger, journalIndex As Journal.IJournalIndex, sessionLoader As ISessionLoaderWrapper)
        _messenger = messenger
        _journalIndex = journalIndex
        _sessionLoader = sessionLoader

        ' Me is the recipient for every registration, so unregistering this instance removes all
        ' of these handlers together.
        _messenger.Register(Of Talbelia.AccuGold.ViewModel.Messages.MainViewModelLoadedMessage)(Me, AddressOf OnMainViewModelLoaded)

        _messenger.Register(Of JournalViewModelFirstTimeLoadedMessage)(Me, AddressOf OnJournalViewModelLoaded)

        _messenger.Register(Of Talbelia.AccuGold.ViewModel.Messages.Session.JournalSessionSavedMessage)(Me, AddressOf OnJournalSessionSaved)
        _messenger.Register(Of Talbelia.AccuGold.ViewModel.Messages.Session.StartNewJournalSessionRequestMessage)(Me, AddressOf OnStartNewJournalSession)
        _messenger.Register(Of Talbelia.AccuGold.ViewModel.Messages.Session.DeleteJournalSessionMessage)(Me, AddressOf OnDeleteJournalSession)
        _messenger.Register(Of Talbelia.AccuGold.ViewModel.Messages.RequestJournalIndexUpdateMessage)(Me, AddressOf OnRequestJournalIndexUpdate)

        _messenger.Register(Of Talbelia.AccuGold.ViewModel.Messages.Session.EditJournalSessionTitleMessage)(Me, AddressOf OnEditJournalSessionTitle)

        _messenger.Register(Of Talbelia.AccuGold.ViewModel.Messages.Session.ExportSessionToFileMessage)(Me, AddressOf OnExportSessionToFile)

        _messenger.Register(Of Talbelia.AccuGold.ViewModel.Messages.Session.ImportSessionToJournalMessage)(Me, AddressOf OnImportSessionToJournal)
    End Sub

    Private Sub OnExportSessionToFile(message As Messages.Session.ExportSessionToFileMessage)
        Dim currentSessionId = GetCurrentSessionId()
        ' When the session being exported is the open one, a silent save is requested first, and
        ' the file-location prompt is passed as its callback so the export can include unsaved
        ' changes.
        If message.Session.Id = currentSessionId Then
            _messenger.Send(New Messages.Session.ForceSaveCurrentJournalSessionSilentlyMessage(Sub() RequestSaveFileLocationFromUser(message.Session)))
        Else
            RequestSaveFileLocationFromUser(message.Session)
        End If
    End Sub

    Private Sub RequestSaveFileLocationFromUser(session As Journal.SessionMetaInfo)
        Dim proposedFileName = SessionFileNameProposer.GetNewFileName(session)
        ' The extension comes from the converter, so certain session kinds may be given a
        ' different extension from the proposed name.
        Dim proposedFileNameWithExtension = FileExtensionConverter.ConvertWhenYukonOrLegacySession(proposedFileName)
        ' The chosen path is handed back through the callback. An empty or null path exports
        ' nothing, so a dialog that returns no name leaves the index untouched.
        _messenger.Send(New Messages.GetSaveFileLocationFromUserMessage(proposedFileNameWithExtension, Sub(outputFileName) ExportSessionWithFileName(session.Id, outputFileName)))
    End Sub

    Private Sub ExportSessionWithFileName(sessionId As Guid, fileName As String)
        If Not String.IsNullOrEmpty(fileName) Then
            Try
                _journalIndex.ExportSessionToNewFile(sessionId, fileName)
                _messenger.Send(New Messages.Session.ExportSessionSuccessMessage())
            Catch ex As Exception
                Log.Error($"Error while exporting session to new file (id: {sessionId})", ex)
                _messenger.Send(New Messages.Session.ExportSessionFailedMessage())
            End Try
        End If
    End Sub

    Private Function GetCurrentSessionId() As Guid
        Dim id As Guid
        ' The lambda writes the captured local. The result is correct only if a receiver answers
        ' before Send returns; otherwise the default Guid is returned.
        _messenger.Send(New Messages.QueryCurrentSessionIdMessage(Sub(currentId) id = currentId))
        Return id
    End Function

    Private Async Sub OnEditJournalSessionTitle(message As Messages.Session.EditJournalSessionTitleMessage)
        Dim currentSessionId = GetCurrentSessionId()
        ' The open session's title is changed through its owner. Any other session is renamed in
        ' the index, and the list is then rebuilt.
        If message.SessionId = currentSessionId Then
            _messenger.Send(New Messages.Session.SetCurrentJournalSessionTitleMessage(message.NewTitle))

        Else
            Await _journalIndex.EditSessionTitle(message.SessionId, message.NewTitle)
            Await UpdateJournalModel()
        End If
    End Sub

    Private Async Sub OnRequestJournalIndexUpdate(message As Messages.RequestJournalIndexUpdateMessage)
        Await UpdateJournalModel()
    End Sub

    Private Async Sub OnDeleteJournalSession(message As Messages.Session.DeleteJournalSessionMessage)
        Try
            ' Only JournalException is turned into DeleteJournalSessionFailedMessage.
            Await _journalIndex.Delete(message.Content)
            Log.Info($"Deleted journal session (id: {message.Content})")
        Catch ex As Journal.Exceptions.JournalException
            Log.Error($"Error while deleting session from index (id: {message.Content})", ex)
            _messenger.Send(New Messages.Session.DeleteJournalSessionFailedMessage())
        End Try
    End Sub

    Private Async Sub OnJournalViewModelLoaded(message As JournalViewModelFirstTimeLoadedMessage)
        Await UpdateJournalModel()
    End Sub

    ''' <summary>
    ''' Fetches the current journal index and sends it to the JournalViewModel
    ''' </summary>
    Private Async Function UpdateJournalModel() As Task
        Dim index = Await _journalIndex.GetAll()
        ' The list is sorted newest activity first: an entry whose last measurement was added
        ' later comes before one with an earlier time. The LINQ query is deferred, so the
        ' receiver's enumeration creates new SessionMetaInfoModel wrappers each time.
        Dim journal = index.OrderByDescending(Function(item) item.LastMeasurementAddedAt) _
                           .Select(Function(x) New SessionMetaInfoModel(x))
        _messenger.Send(New Messages.Session.UpdateJournalMessage(journal))
    End Function

    Private Async Sub OnMainViewModelLoaded(message As Talbelia.AccuGold.ViewModel.Messages.MainViewModelLoadedMessage)
        ' The index is initialized when the main view model reports it has loaded, not in the
        ' constructor.
        Await _journalIndex.Initialize()
    End Sub

    Private Async Sub OnJournalSessionSaved(message As Messages.Session.JournalSessionSavedMessage)
        Log.Info($"Add or update journal session (id: {message.Content})")
        ' AddOrUpdate is awaited before the refresh so the saved session appears in the pushed
        ' list.
        Await _journalIndex.AddOrUpdate(message.Content)
        Await UpdateJournalModel()
    End Sub

    Private Async Sub OnStartNewJournalSession(message As Messages.Session.StartNewJournalSessionRequestMessage)
        Dim newJournal = _journalIndex.StartNewJournalSession()
        ' The requester gets the new session through the message's callback before the journal
        ' list is refreshed.
        message.Content.Invoke(newJournal)
        Await UpdateJournalModel()
    End Sub

    Private Async Sub OnImportSessionToJournal(message As Messages.Session.ImportSessionToJournalMessage)
        ' The wait cursor is hidden on each exit path: after the import call succeeds, on a
        ' duplicate, and on any other failure.
        _messenger.Send(New Messages.ShowWaitCursorMessage())
        Dim importedSession As Journal.SessionMetaInfo
        Try
            Dim sessionFromFile = Await _sessionLoader.OpenSession(message.FileName)
            Dim importSession As JournalSession = sessionFromFile.ToJournalSession(Talbelia.AccuGold.Journal.JournalDefinitions.JournalDefaultWorkspace)
            ' The title is taken from the file name, so for example "C:\data\Ring 1.ext" gives the
            ' title "Ring 1".
            importSession.Title = IO.Path.GetFileNameWithoutExtension(message.FileName)

            importedSession = Await _journalIndex.ImportSession(importSession)
            _messenger.Send(New Messages.HideWaitCursorMessage())
            ' If the index returns Nothing, neither a success message nor a failure message is
            ' sent.
            If importedSession IsNot Nothing Then
                _messenger.Send(New Messages.Session.ImportSessionToJournalSuccessMessage(New SessionMetaInfoModel(importedSession)))
            End If

        Catch ex As Journal.Exceptions.ImportExistingSessionException
            ' A session that already exists is logged only as a warning and gets its own message,
            ' distinct from a general failure.
            Log.Warn($"Error: Session already exsists in journal (file: {message.FileName})", ex)
            _messenger.Send(New Messages.HideWaitCursorMessage())
            _messenger.Send(New Messages.Session.ImportSessionAlreadyExistsInJournalMessage())
        Catch ex As Exception
            Log.Error($"Error while importing session to journal (file: {message.FileName})", ex)
            _messenger.Send(New Messages.HideWaitCursorMessage())
            _messenger.Send(New Messages.Session.ImportSessionToJournalFailedMessage())
        End Try
        ' The list is refreshed whatever the outcome, including after a failed import.
        Await UpdateJournalModel()
    End Sub

End Class
End Namespace
