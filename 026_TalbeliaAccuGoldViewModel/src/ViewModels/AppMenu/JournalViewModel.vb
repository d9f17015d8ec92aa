' Backs the session journal screen: it keeps the list of journal session summaries, feeds it to a
' paged list view, tracks the selected entry, and turns user commands (open, new, delete, rename,
' export, import) into messenger requests. It never reads or writes session files itself. Other
' components do that work and report back through the handlers registered in the constructor,
' which show toasts or hand over a new list. The list is always replaced, never edited in place:
' SetJournalSessionsList copies the input, pushes it to the paged view and reselects the entry
' whose id matches the current session, which it gets from a query message answered by callback. A
' flag remembers whether the user has already agreed to record into an older journal session, and
' opening any journal session resets it.
Imports System.Collections.Generic
Imports System.IO.Abstractions
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Controls
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Telemetry
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Session
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels.Journal
Imports System.IO
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports System.Diagnostics.CodeAnalysis

Namespace ViewModels.AppMenu
Public Class JournalViewModel
    Inherits ViewModelBase

    Private Shared ReadOnly Log As Logger = New Logger()
    Private ReadOnly _fileSystem As IFileSystem
    ''' <summary>
    ''' Replaced by a fresh list each time SetJournalSessionsList runs, so code that holds an older
    ''' reference sees stale contents.
    ''' </summary>
    Private _journalSessions As ICollection(Of SessionMetaInfoModel)
    Private _isLoading As Boolean
    Private _selectedItem As SessionMetaInfoModel
    ''' <summary>
    ''' Makes sure the first-time-loaded message is sent only once for each instance, however often
    ''' the view raises its Loaded command.
    ''' </summary>
    Private _isFirstTimeLoading As Boolean = True
    Private _pagedSessions As IPagedListViewModel(Of SessionMetaInfoModel)
    ''' <summary>
    ''' Stays True until the user confirms recording into a historic journal session;
    ''' OnJournalSessionOpened sets it back to True.
    ''' </summary>
    Private _shouldWarnBeforeRecording As Boolean = True

    Public ReadOnly Property PagedSessions As IPagedListViewModel(Of SessionMetaInfoModel)
        Get
            Return _pagedSessions
        End Get
    End Property

    Public ReadOnly Property JournalSessions As ICollection(Of SessionMetaInfoModel)
        Get
            Return _journalSessions
        End Get
    End Property

    Public Property SelectedItem As SessionMetaInfoModel
        Get
            Return _selectedItem
        End Get
        Set(value As SessionMetaInfoModel)
            ' MvvmLight's Set raises PropertyChanged only when the value actually changes;
            ' RaiseUiChanged raises it again unconditionally after list swaps.
            [Set](Of SessionMetaInfoModel)(NameOf(SelectedItem), _selectedItem, value)
        End Set
    End Property

    ''' <summary>
    ''' Has no setter, so its change notification comes only from RaiseUiChanged.
    ''' </summary>
    Public ReadOnly Property IsNoSessionsAvailable As Boolean
        Get
            Return _journalSessions Is Nothing OrElse _journalSessions.Count = 0
        End Get
    End Property

    Public Property IsLoading As Boolean
        Get
            Return _isLoading
        End Get
        Set(value As Boolean)
            [Set](NameOf(IsLoading), _isLoading, value)
        End Set
    End Property

    Public ReadOnly Property OnLoadedCommand As RelayCommand
        Get
            Return _OnLoadedCommand
        End Get
    End Property

    Public ReadOnly Property NewSessionCommand As RelayCommand
        Get
            Return _NewSessionCommand
        End Get
    End Property

    Public ReadOnly Property DeleteSessionCommand As RelayCommand(Of Guid)
        Get
            Return _DeleteSessionCommand
        End Get
    End Property

    Public ReadOnly Property EditSessionTitleCommand As RelayCommand(Of Guid)
        Get
            Return _EditSessionTitleCommand
        End Get
    End Property

    Public ReadOnly Property OpenJournalSessionCommand As RelayCommand(Of RoutedEventArgs)
        Get
            Return _OpenJournalSessionCommand
        End Get
    End Property

    Public ReadOnly Property ExportToFileCommand As RelayCommand(Of SessionMetaInfoModel)
        Get
            Return _ExportToFileCommand
        End Get
    End Property

    Public ReadOnly Property ImportSessionCommand As RelayCommand
        Get
            Return _ImportSessionCommand
        End Get
    End Property

    Public Sub New(messenger As IMessenger, fileSystem As IFileSystem)
        MyBase.New(messenger)
        _fileSystem = fileSystem

        ' The paged view starts over this same empty list with the value 20; each later
        ' replacement list reaches it through UpdateSourceList.
        _journalSessions = New List(Of SessionMetaInfoModel)
        _pagedSessions = New PagedListViewModel(Of SessionMetaInfoModel)(_journalSessions, messenger, 20)

        ' Each registration below routes one message type to its handler for the lifetime of this
        ' instance.
        MessengerInstance.Register(Of UpdateJournalMessage)(Me, AddressOf OnUpdateJournal)
        MessengerInstance.Register(Of JournalSessionOpenedMessage)(Me, AddressOf OnJournalSessionOpened)
        MessengerInstance.Register(Of SessionOpenedMessage)(Me, AddressOf OnSessionOpened)
        MessengerInstance.Register(Of MeasurementAddedToSessionMessage)(Me, AddressOf OnMeasurementAddedToSession)
        MessengerInstance.Register(Of MeasurementRemovedFromSessionMessage)(Me, AddressOf OnMeasurementRemovedFromSession)
        MessengerInstance.Register(Of SessionChangedMessage)(Me, AddressOf OnSessionChanged)
        MessengerInstance.Register(Of DeleteJournalSessionFailedMessage)(Me, AddressOf OnDeleteJournalSessionFailed)
        MessengerInstance.Register(Of ExportSessionFailedMessage)(Me, AddressOf OnExportSessionFailed)
        MessengerInstance.Register(Of ExportSessionSuccessMessage)(Me, AddressOf OnExportSessionSuccess)

        MessengerInstance.Register(Of QueryIsCurrentSessionReadyToRecord)(Me, AddressOf OnQueryIsCurrentSessionReadyToRecord)

        MessengerInstance.Register(Of ImportSessionToJournalFailedMessage)(Me, AddressOf OnImportSessionToJournalFailed)
        MessengerInstance.Register(Of ImportSessionToJournalSuccessMessage)(Me, AddressOf OnImportSessionToJournalSuccess)
        MessengerInstance.Register(Of ImportSessionAlreadyExistsInJournalMessage)(Me, AddressOf OnImportSessionAlreadyExistsInJournal)

    End Sub

    ''' <summary>
    ''' Answers through the message's callback. While the warning is armed and an older journal
    ''' session is current, the user is asked first. Confirming disarms the warning, so later
    ''' recordings pass without asking until another journal session is opened. Declining keeps it
    ''' armed. In every other case the answer is True at once.
    ''' </summary>
    Private Sub OnQueryIsCurrentSessionReadyToRecord(message As QueryIsCurrentSessionReadyToRecord)
        If Me._shouldWarnBeforeRecording AndAlso Me.IsCurrentSessionHistoricJournalSession() Then
            MessengerInstance.Send(New ConfirmRecordingInHistoricSessionMessage(Sub(confirmed As Boolean)
                                                                                    Me._shouldWarnBeforeRecording = Not confirmed
                                                                                    message.Callback.Invoke(confirmed)
                                                                                End Sub))
        Else
            message.Callback.Invoke(True)
        End If
    End Sub

    Private Sub OnImportSessionAlreadyExistsInJournal(message As ImportSessionAlreadyExistsInJournalMessage)
        Telemetry.Current.TrackEvent("Journal", "Command", "ImportSession_Skipped")
        Dim toast = New ToastWarning(
            ViewModelResources.Toast_ImportSessionToJournalFailed_Title,
            ViewModelResources.Toast_ImportSessionAlreadyExistsInJournal_Text,
            ToastClosingMode.WithUserConfirmation()
        )
        MessengerInstance.Send(New ShowToastMessage(toast))
    End Sub

    Private Sub OnImportSessionToJournalSuccess(message As ImportSessionToJournalSuccessMessage)
        Telemetry.Current.TrackEvent("Journal", "Command", "ImportSession")
        ' The title goes through Path.GetFileName, so only the part after the last directory
        ' separator shows in the toast.
        Dim toast = New ToastSuccess(
            ViewModelResources.Toast_ImportSessionSuccess_Title,
            String.Format(ViewModelResources.Toast_ImportSessionSuccess_Text, Path.GetFileName(message.Session.DisplayTitle)),
            ToastClosingMode.AutoHide()) With {.AutoHideTimeoutInMilliSeconds = 3000}
        MessengerInstance.Send(New ShowToastMessage(toast))
    End Sub

    Private Sub OnImportSessionToJournalFailed(message As ImportSessionToJournalFailedMessage)
        Telemetry.Current.TrackEvent("Journal", "Command", "ImportSession_Failed")
        Dim toast = New ToastWarning(
            ViewModelResources.Toast_ImportSessionToJournalFailed_Title,
            ViewModelResources.Toast_ImportSessionToJournalFailed_Text,
            ToastClosingMode.WithUserConfirmation()
        )
        MessengerInstance.Send(New ShowToastMessage(toast))
    End Sub

    ''' <summary>
    ''' The chosen path comes back through a callback; a null or empty path, as when the user picks
    ''' nothing, sends no import request.
    ''' </summary>
    Private Sub OnImportSession()
        MessengerInstance.Send(
            New RequestImportSessionLocationFromUserMessage(Sub(filePath As String)
                                                                If String.IsNullOrEmpty(filePath) Then Return
                                                                MessengerInstance.Send(New ImportSessionToJournalMessage(filePath))
                                                            End Sub))
    End Sub

    <SuppressMessage("ReSharper", "RedundantTypeArgumentsOfMethod")>
    Private Function IsCurrentSessionHistoricJournalSession()
        Dim currentSession As MeasurementSession = Nothing
        Dim isHistoricJournalSession = False
        ' The callback must run during Send for currentSession to be filled; if no recipient
        ' answers, it stays Nothing and the result is False.
        MessengerInstance.Send(New AnnounceCurrentSessionAndMeasurementMessage(Sub(session As MeasurementSession, m As SingleMeasurement) currentSession = session))

        If currentSession IsNot Nothing AndAlso currentSession.GetType() = GetType(JournalSession) Then
            Dim currentHistoricJournalSession As SessionMetaInfoModel = Me._journalSessions.FirstOrDefault()
            If currentHistoricJournalSession Is Nothing Then
                Return isHistoricJournalSession
            End If

            isHistoricJournalSession = currentHistoricJournalSession.SessionId <> currentSession.Id
        End If

        Return isHistoricJournalSession
    End Function

    Private Sub OnExportToFile(model As SessionMetaInfoModel)
        Telemetry.Current.TrackEvent("Journal", "Command", "ExportSession")
        MessengerInstance.Send(New ExportSessionToFileMessage(model.Source))
    End Sub

    Private Sub OnEditSessionTitle(sessionId As Guid)
        ' The id is expected to be in the list, because the title is read straight off the match.
        Dim currentTitle = JournalSessions.FirstOrDefault(Function(x) x.SessionId = sessionId).DisplayTitle
        Dim editToast As New ToastUserInput(ViewModelResources.Toast_EditSessionTitle_Title, Sub(newTitle)
                                                                                                  ' An unchanged title sends nothing and records no
                                                                                                  ' telemetry.
                                                                                                  If Not currentTitle = newTitle Then
                                                                                                      Telemetry.Current.TrackEvent("Journal", "Command", "EditSessionTitle")
                                                                                                      OnConfirmNewSessionTitle(sessionId, newTitle)
                                                                                                  End If
                                                                                              End Sub,
                                        ViewModelResources.Toast_EditSessionTitle_PrimaryButton_Text,
                                        Nothing,
                                        ViewModelResources.Toast_DefaultCancelActionName_Text,
                                        currentTitle
                                        )
        MessengerInstance.Send(New ShowToastMessage(editToast))
    End Sub

    Private Sub OnConfirmNewSessionTitle(sessionId As Guid, newTitle As String)
        ' Replaces tabs and Environment.NewLine sequences with spaces so the stored title stays on
        ' one line, e.g. "Run" + tab + "2" becomes "Run 2".
        newTitle = newTitle.Replace(vbTab, " ").Replace(Environment.NewLine, " ")
        MessengerInstance.Send(New EditJournalSessionTitleMessage(sessionId, newTitle))
    End Sub

    Private Sub OnDeleteJournalSessionFailed(message As DeleteJournalSessionFailedMessage)
        Dim toast = New ToastWarning(
            ViewModelResources.Toast_DeleteJournalSessionFailed_Title,
            ViewModelResources.Toast_DeleteJournalSessionFailed_Text,
            ToastClosingMode.WithUserConfirmation()
        )
        MessengerInstance.Send(New ShowToastMessage(toast))
        ' The entry was already removed from the list before the delete result arrived, so a
        ' refreshed index is requested to bring the list back in line with storage.
        MessengerInstance.Send(New RequestJournalIndexUpdateMessage())
    End Sub

    Private Sub OnExportSessionFailed(message As ExportSessionFailedMessage)
        Dim toast = New ToastWarning(
            ViewModelResources.Toast_ExportSessionFailed_Title,
            ViewModelResources.Toast_ExportSessionFailed_Text,
            ToastClosingMode.WithUserConfirmation()
        )
        MessengerInstance.Send(New ShowToastMessage(toast))
    End Sub
    Private Sub OnExportSessionSuccess(message As ExportSessionSuccessMessage)
        Dim toast = New ToastSuccess(
            ViewModelResources.Toast_ExportSessionSuccess_Title,
            ToastClosingMode.AutoHide()
        ) With {
            .AutoHideTimeoutInMilliSeconds = 3000
        }
        MessengerInstance.Send(New ShowToastMessage(toast))
    End Sub

    Private Sub OnDeleteSession(sessionId As Guid)
        Dim currentTitle = JournalSessions.FirstOrDefault(Function(x) x.SessionId = sessionId).DisplayTitle
        ' The deletion only runs from the toast's primary action; cancelling leaves both the list
        ' and storage unchanged.
        Dim deleteToast As New ToastWarning(
            String.Format(ViewModelResources.Toast_DeleteJournalSession_Title, currentTitle),
            ViewModelResources.Toast_DeleteJournalSession_Text,
            Sub()
                OnConfirmDeleteSession(sessionId)
            End Sub,
            ViewModelResources.Toast_DefaultPrimaryActionName_Text,
            Nothing,
            Nothing,
            Nothing,
            ViewModelResources.Toast_DefaultCancelActionName_Text)
        MessengerInstance.Send(New ShowToastMessage(deleteToast))
    End Sub

    Private Sub OnConfirmDeleteSession(sessionId As Guid)
        Telemetry.Current.TrackEvent("Journal", "Command", "DeleteSession")


        ' Captured before SetJournalSessionsList, which reselects by current session id and would
        ' otherwise overwrite what the user had selected.
        Dim previouslySelectedItem = SelectedItem
        Dim deleteFromList = _journalSessions.FirstOrDefault(Function(x) x.SessionId = sessionId)

        ' The delete is requested first, and the entry is then dropped locally without waiting for
        ' the outcome; a failure is handled in OnDeleteJournalSessionFailed.
        MessengerInstance.Send(New DeleteJournalSessionMessage(sessionId))

        ' Works on a copy because the list is only ever replaced; if the id was not found,
        ' Remove(Nothing) leaves the copy unchanged.
        Dim itemsAfterDelete = _journalSessions.ToList()
        itemsAfterDelete.Remove(deleteFromList)
        SetJournalSessionsList(itemsAfterDelete)
        ChooseNextSelectedSession(previouslySelectedItem)
        RaiseUiChanged()
    End Sub

    ''' <summary>
    ''' An empty list starts a new journal session. A selection that is still present is kept.
    ''' Otherwise the first entry is selected and opened. Example: deleting the open session X from
    ''' [X, Y] leaves [Y]; X is gone, so Y is selected and its file opened.
    ''' </summary>
    Private Sub ChooseNextSelectedSession(selection As SessionMetaInfoModel)
        If _journalSessions.Count = 0 Then
            MessengerInstance.Send(New StartNewJournalSessionMessage())
        ElseIf _journalSessions.Contains(selection) Then
            SelectedItem = selection
        Else
            SelectedItem = _journalSessions.FirstOrDefault()
            MessengerInstance.Send(New OpenJournalSessionMessage(_selectedItem.Filename))
        End If
    End Sub

    Private Sub OnSessionChanged(message As SessionChangedMessage)
        UpdateSessionMetaInfoModel(message.Content)
    End Sub

    Private Sub OnMeasurementRemovedFromSession(message As MeasurementRemovedFromSessionMessage)
        UpdateSessionMetaInfoModel(message.Session)
    End Sub

    Private Sub OnMeasurementAddedToSession(message As MeasurementAddedToSessionMessage)
        UpdateSessionMetaInfoModel(message.Session)
        ' The meta info is updated first so the newest-first sort by LastMeasurementAddedAt
        ' already uses the new timestamp.
        SetJournalSessionsList(_journalSessions.OrderByDescending(Function(item) item.LastMeasurementAddedAt))
    End Sub

    Private Sub UpdateSessionMetaInfoModel(session As MeasurementSession)
        ' The exact type check skips plain MeasurementSession instances and any other subclass.
        If session.[GetType]() IsNot GetType(JournalSession) Then
            Return
        End If
        Dim sessionId = session.Id
        Dim sessionMetaInfoModel = _journalSessions.FirstOrDefault(Function(x) x.SessionId = sessionId)
        If sessionMetaInfoModel IsNot Nothing Then
            ' Updated in place; the list is not replaced, so selection and paging stay as they
            ' are.
            sessionMetaInfoModel.Update(DirectCast(session, JournalSession), _fileSystem)
        End If
    End Sub

    Private Sub OnJournalSessionOpened(message As JournalSessionOpenedMessage)
        ' Opening a journal session re-arms the recording warning before the entry is selected.
        _shouldWarnBeforeRecording = True

        ' If the opened id is not in the list, the selection becomes Nothing.
        SelectedItem = _journalSessions.FirstOrDefault(Function(x) x.SessionId = message.Content)
    End Sub

    Private Sub OnSessionOpened(message As SessionOpenedMessage)
        ' Any non-journal session open clears the selection.
        SelectedItem = Nothing
    End Sub

    Private Function GetCurrentSessionId() As Guid
        ' Stays the empty Guid if no recipient answers the query, which matches no entry unless
        ' one has an empty id.
        Dim selectedId = New Guid
        MessengerInstance.Send(New QueryCurrentSessionIdMessage(Sub(id As Guid) selectedId = id))

        Return selectedId
    End Function

    Private Sub OnOpenJournalSession(args As RoutedEventArgs)
        ' Clicks from scrollbar parts (repeat buttons, thumbs) or from buttons inside the list are
        ' ignored, so only clicks on a row open a session.
        If IsNotASession(args.OriginalSource) Then
            Return
        End If

        ' The event source is expected to be the session ListView; any other source makes the cast
        ' throw.
        Dim sessionListView = CType(args.Source, ListView)

        If sessionListView.SelectedItem Is Nothing Then
            Return
        End If

        Dim currentSession As MeasurementSession = Nothing
        MessengerInstance.Send(New AnnounceCurrentSessionAndMeasurementMessage(Sub(session As MeasurementSession, sm As SingleMeasurement) currentSession = session))
        ' Only a session whose runtime type is exactly MeasurementSession counts as generic.
        Dim currentSessionIsGeneric = currentSession IsNot Nothing AndAlso (currentSession.[GetType]() Is GetType(MeasurementSession))
        Dim currentSessionMetaInfoModel As SessionMetaInfoModel = Nothing
        If currentSession IsNot Nothing Then
            currentSessionMetaInfoModel = JournalSessions.FirstOrDefault(Function(x) x.SessionId = currentSession.Id)
        End If

        ' When the clicked entry is already the open non-generic session, the dialog just closes
        ' instead of reopening the same file.
        If (Not currentSessionIsGeneric AndAlso currentSessionMetaInfoModel IsNot Nothing AndAlso currentSessionMetaInfoModel.SessionId = sessionListView.SelectedItem.SessionId) Then
            MessengerInstance.Send(New CloseJournalDialogMessage())
            Return
        End If

        Telemetry.Current.TrackEvent("Journal", "Command", "OpenSession")
        Dim selectedSession = CType(sessionListView.SelectedItem, SessionMetaInfoModel)
        ' Opening is requested by file name, and the dialog closes right after.
        MessengerInstance.Send(New OpenJournalSessionMessage(selectedSession.Filename))
        MessengerInstance.Send(New CloseJournalDialogMessage())
    End Sub

    ''' <summary>
    ''' Returns True for RepeatButton, Thumb and Button sources and False for every other source.
    ''' </summary>
    Private Shared Function IsNotASession(originalSource As Object) As Boolean
        If TypeOf originalSource Is System.Windows.Controls.Primitives.RepeatButton Then
            Return True
        End If

        If TypeOf originalSource Is System.Windows.Controls.Primitives.Thumb Then
            Return True
        End If

        If TypeOf originalSource Is Button Then
            Return True
        End If

        Return False
    End Function

    Private Sub SetJournalSessionsList(list As IEnumerable(Of SessionMetaInfoModel))
        ' IsLoading brackets the swap so bound views can tell a list replacement is in progress.
        IsLoading = True
        Dim previouslySelectedItem = SelectedItem
        ' Copies the input, so a lazy sequence such as the OrderByDescending result is evaluated
        ' once here.
        _journalSessions = list.ToList()
        _pagedSessions.UpdateSourceList(_journalSessions)

        Dim currentSessionId = GetCurrentSessionId()
        ' The selection follows the current session id, not the previous selection; if the current
        ' session is not listed, nothing is selected.
        SelectedItem = _journalSessions.FirstOrDefault(Function(s) s.SessionId = currentSessionId)
        RaiseUiChanged()
        IsLoading = False
    End Sub

    ''' <summary>
    ''' JournalSessions and IsNoSessionsAvailable have no setters, so these notifications are the
    ''' only way bindings learn of a new list.
    ''' </summary>
    Private Sub RaiseUiChanged()
        RaisePropertyChanged("JournalSessions")
        RaisePropertyChanged("SelectedItem")
        RaisePropertyChanged("IsNoSessionsAvailable")
    End Sub

    Private Sub OnUpdateJournal(message As UpdateJournalMessage)
        SetJournalSessionsList(message.Content)
    End Sub

    Private Sub OnLoaded()
        ' Only the first Loaded of this instance sends the notification; later loads do nothing.
        If _isFirstTimeLoading Then
            _isFirstTimeLoading = False
            MessengerInstance.Send(New JournalViewModelFirstTimeLoadedMessage())
        End If
    End Sub

    Private Sub OnNewSession()
        Telemetry.Current.TrackEvent("Journal", "Command", "NewSession")
        ' A new journal session is requested first, then the dialog closes.
        MessengerInstance.Send(New StartNewJournalSessionMessage())
        MessengerInstance.Send(New CloseJournalDialogMessage())
    End Sub

    ''' <summary>
    ''' Each command wraps one private handler, and the public read-only properties above expose
    ''' them to the view.
    ''' </summary>
    Private _OnLoadedCommand As RelayCommand = New RelayCommand(AddressOf OnLoaded)

    Private _NewSessionCommand As RelayCommand = New RelayCommand(AddressOf OnNewSession)

    Private _DeleteSessionCommand As RelayCommand(Of Guid) = New RelayCommand(Of Guid)(AddressOf OnDeleteSession)

    Private _EditSessionTitleCommand As RelayCommand(Of Guid) = New RelayCommand(Of Guid)(AddressOf OnEditSessionTitle)

    Private _OpenJournalSessionCommand As RelayCommand(Of RoutedEventArgs) = New RelayCommand(Of RoutedEventArgs)(AddressOf OnOpenJournalSession)

    Private _ExportToFileCommand As RelayCommand(Of SessionMetaInfoModel) = New RelayCommand(Of SessionMetaInfoModel)(AddressOf OnExportToFile)

    Private _ImportSessionCommand As RelayCommand = New RelayCommand(AddressOf OnImportSession)
End Class
End Namespace
