' Keeps the application's current measurement session and selected measurement, and reacts to
' messenger traffic that opens, creates, imports, saves and deletes sessions and that adds,
' extracts, filters and removes measurements. Every switch of session or selection goes through
' the CurrentSession and CurrentMeasurement setters. Those setters broadcast SessionChangedMessage
' and SelectedMeasurementChangedMessage and hand the session to the backup saver. The constructor
' registers all message handlers before it loads any session named at startup. Before switching
' sessions, a journal session is saved silently while any other session asks the user, and a
' negative answer stops the switch. Renewed measurements and finished-state handling are run on
' the UI thread through the dispatcher helper.
Imports System.Windows.Input
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Session
Imports Obdedex.MeasurementFramework.TcpDeviceServer
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Microsoft.Win32
Imports Talbelia.AccuGold.Journal
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.AutoExport
Imports Talbelia.AccuGold.ViewModel.Helpers.Session
Imports Talbelia.AccuGold.ViewModel.Helpers.Update
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.AccuGold.ViewModel.YukonAdapters
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.CommonTypes
Imports Talbelia.Devices.Digitizer
Imports Talbelia.Devices.Yukon
Imports Talbelia.Yukon.YukonProtocol
Imports Obdedex.MeasurementFramework.Converters
Imports System.IO.Abstractions
Imports Obdedex.BuildingBlocks.Telemetry

Public Class Model
    Private Shared ReadOnly Log As Logger = New Logger("Talbelia.AccuGold.ViewModel.Model")

    Private _currentSession As MeasurementSession

    ''' <summary>
    ''' Declared WithEvents, so each measurement assigned here, including through the
    ''' CurrentMeasurement setter, gets its MeasurementStateChanged event wired to
    ''' CurrentMeasurementMeasurementStateChanged, and the previous one is unwired; it starts as an
    ''' empty measurement rather than Nothing.
    ''' </summary>
    Private WithEvents _currentMeasurement As SingleMeasurement = New SingleMeasurement

    Private _device As MeasurementDevice
    Private ReadOnly _fileSystem As IFileSystem
    ''' <summary>
    ''' Receives the current session on every session change; the Friend constructor replaces it
    ''' only after the chained constructor has run, so anything that constructor set went to this
    ''' field-initialized instance.
    ''' </summary>
    Private ReadOnly _backupSaver As BackupSaver = New BackupSaver
    Private ReadOnly _messenger As IMessenger
    Private ReadOnly _dispatcherHelper As IAmADispatcherHelper

    ''' <summary>
    ''' Get a new hashcode because of fact, that default hashcode is 0
    ''' </summary>
    Private _privateHashCode As Integer

    Public Property CurrentSession As MeasurementSession
        Get
            Return _currentSession
        End Get
        Private Set(value As MeasurementSession)
            ' Assigning the instance that is already current is ignored, so no message is sent and
            ' the backup saver is not touched.
            If _currentSession IsNot value Then
                _currentSession = value

                ' Listeners always receive a session object: clearing the session broadcasts a
                ' freshly built empty session with Guid.Empty as id, while the backup saver still
                ' gets the real value, Nothing included.
                If value IsNot Nothing Then
                    _messenger.Send(New SessionChangedMessage(CurrentSession))
                Else
                    ' Send an empty session
                    _messenger.Send(New SessionChangedMessage(New MeasurementSession(New MeasurementCollection, "", "", Guid.Empty, DateTime.Now)))
                End If

                ' The backup saver follows every session change, including a change to Nothing.
                _backupSaver.SetSession(value)
            End If
        End Set
    End Property

    Public Property CurrentMeasurement As SingleMeasurement
        Get
            Return _currentMeasurement
        End Get

        Private Set(value As SingleMeasurement)
            ' Only a different instance raises the selection message; callers that need a refresh
            ' for the instance already selected, such as TryToAddWave, send the message
            ' themselves.
            If _currentMeasurement IsNot value Then
                _currentMeasurement = value

                Log.Log(LogLevel.UserInfo, "Model ({0}) SelectedMeasurementChangedMessage sended", GetPrivateHashCode())
                _messenger.Send(New SelectedMeasurementChangedMessage(value))
                ' Asks WPF to re-check CanExecute on commands so that bound commands reflect the
                ' new selection.
                CommandManager.InvalidateRequerySuggested()

            End If
        End Set
    End Property

    Public Sub New(device As MeasurementDevice, fileSystem As IFileSystem, sessionFileName As String)
        ' Uses the process-wide default messenger and a new dispatcher helper.
        Me.New(device, fileSystem, sessionFileName, Messenger.Default, New DispatcherHelper)
    End Sub

    Public Sub New(device As MeasurementDevice, fileSystem As IFileSystem, sessionFileName As String, messenger As IMessenger, dispatcherHelper As IAmADispatcherHelper)
        If device Is Nothing Then Throw New ArgumentNullException(NameOf(device))
        _device = device

        ' The messenger must be assigned before LoadSessionWhenExist, because setting a loaded
        ' session sends messages through it.
        _fileSystem = fileSystem
        _messenger = messenger
        _dispatcherHelper = dispatcherHelper
        ' Handlers are registered before the startup session loads, so they are already in place
        ' for any message raised while loading.
        InitMessaging()

        LoadSessionWhenExist(fileSystem, sessionFileName)
    End Sub

    ''' <summary>
    ''' Internal only for unit tests
    ''' </summary>
    Friend Sub New(device As MeasurementDevice, fileSystem As IFileSystem, backupSaver As BackupSaver)
        Me.New(device, fileSystem, "")
        _backupSaver = backupSaver
    End Sub

    Public Sub SetNewDevice(newDevice As MeasurementDevice)
        If newDevice Is Nothing Then Throw New ArgumentNullException(NameOf(newDevice))
        _device = newDevice
    End Sub


    Private Sub OnMainViewModelLoadedMessage(obj As MainViewModelRenderedMessage)

        ' With no session loaded at startup, a journal session is requested; the callback installs
        ' it and only then starts the backup saver, so the unsaved-measurement check runs against
        ' that new session.
        If CurrentSession Is Nothing Then
            _messenger.Send(
                New StartNewJournalSessionRequestMessage((Sub(s)
                                                              SetSessionAndMeasurement(s)
                                                              _backupSaver.InitBackupSaverAndCheckForUnsavedMeasurements(CurrentSession, AddressOf OnMeasurementBackupsFound)
                                                          End Sub)))
        Else
            ' A session already loaded at startup is handed to the backup check directly.
            _backupSaver.InitBackupSaverAndCheckForUnsavedMeasurements(CurrentSession, AddressOf OnMeasurementBackupsFound)
        End If
    End Sub

    Private Sub LoadSessionWhenExist(fileSystem As IFileSystem, sessionFileName As String)
        Try
            ' A missing file is not an error; the model simply starts without a session.
            If fileSystem.File.Exists(sessionFileName) Then
                LoadSession(fileSystem, sessionFileName)
            End If
        Catch ex As Exception
            Log.Error("Open session from command line failed.", ex)
            _messenger.Send(New ShowToastMessage(New ToastFail(My.Resources.ViewModelResources.Toast_LoadSessionError_Title, ToastClosingMode.WithUserConfirmation)))
        End Try
    End Sub

    Private Sub LoadSession(fileSystem As IFileSystem, sessionFileName As String)
        Dim newSession As MeasurementSession

        ' YukonSessionLoader decides the file format from the file name; everything else goes
        ' through MeasurementSession.Open.
        If YukonSessionLoader.IsYukonSession(sessionFileName) Then
            newSession = LoadYukonSession(fileSystem, sessionFileName)
        Else
            newSession = MeasurementSession.Open(fileSystem, sessionFileName)
        End If

        ' Item types of the loaded session are upgraded before it becomes current.
        newSession = ItemTypesUpgrader.UpgradeSession(newSession)

        SetSessionAndMeasurement(newSession)
    End Sub

    Private Function LoadYukonSession(fileSystem As IFileSystem, sessionFileName As String) As MeasurementSession

        Dim loader As New YukonSessionLoader(fileSystem)
        Return loader.Load(sessionFileName)

    End Function

    Private Sub SetSessionAndMeasurement(newSession As MeasurementSession)
        ' The session is set first so SessionChangedMessage goes out before the selection message;
        ' the first measurement is then selected, or Nothing for an empty session. newSession must
        ' not be Nothing, since its Measurements are read.
        CurrentSession = newSession
        CurrentMeasurement = CurrentSession.Measurements.Items.FirstOrDefault()
    End Sub

    Private Sub InitMessaging()
#Region "Session"
        ' Each registration ties one message type to one handler, with Me as the recipient.
        _messenger.Register(Of StartNewSessionMessage)(Me, AddressOf OnStartNewSession)
        _messenger.Register(Of OpenSessionMessage)(Me, AddressOf OnOpenSession)
        _messenger.Register(Of ImportSessionMessage)(Me, AddressOf OnImportSession)
#End Region

#Region "Measurement"
        _messenger.Register(Of RequestChangeSelectedMeasurementMessageByIndex)(Me, AddressOf OnSelectMeasurementByIndex)
        _messenger.Register(Of RequestChangeSelectedMeasurementMessage)(Me, AddressOf OnChangeSelectedMeasurementRequestArrived)
        _messenger.Register(Of DeleteMeasurementRangeMessage)(Me, AddressOf OnDeleteMeasurementRange)
        _messenger.Register(Of CurrentMeasurementRenewed)(Me, AddressOf OnCurrentMeasurementRenewedAsync)
        _messenger.Register(Of AssignCommentToMeasurementMessage)(Me, AddressOf OnAssignCommentToMeasurementAsync)
        _messenger.Register(Of ExtractMeasurementByStartAndEndTimeMessage)(Me, AddressOf OnExtractedMeasurementByStartAndEndTimeAsync)
        _messenger.Register(Of RemoveBandwidthFilterMessage)(Me, AddressOf OnRemoveBandwidthFilterMessage)
        _messenger.Register(Of SetBandwidthFilterMessage)(Me, AddressOf OnSetBandwidthFilter)
#End Region

#Region "CheckAppVersionUpdate"
        _messenger.Register(Of CheckAppVersionUpdateMessage)(Me, AddressOf OnCheckAppVersionUpdateMessage)
        _messenger.Register(Of MainViewModelRenderedMessage)(Me, AddressOf OnMainViewModelLoadedMessage)
#End Region

#Region "Navigation"
        _messenger.Register(Of CloseApplicationMessage)(Me, AddressOf OnCloseApplicationMessage)
        _messenger.Register(Of ApplicationIsAboutToCloseMessage)(Me, AddressOf OnApplicationIsAboutToClose)
#End Region

        _messenger.Register(Of FullResolutionWaveAvailableMessage)(Me, AddressOf OnFullResolutionWaveAvailableMessage)
        _messenger.Register(Of AnnounceCurrentSessionAndMeasurementMessage)(Me, AddressOf OnAnnounceCurrentSessionAndMeasurementMessage)

        _messenger.Register(Of SelectMeasurementProfileFileMessage)(Me, AddressOf OnSelectMeasurementProfileFileMessage)
        _messenger.Register(Of OpenSessionFromFileMessage)(Me, AddressOf OnOpenSessionFromFile)
        _messenger.Register(Of OpenJournalSessionMessage)(Me, AddressOf OnOpenJournalSession)
        _messenger.Register(Of SelectAgHostRawReplayDataFileMessage)(Me, AddressOf OnSelectAgHostRawReplayDataFileMessage)
        _messenger.Register(Of SelectProfileLibraryZipMessage)(Me, AddressOf OnSelectProfileLibraryZipMessage)

        _messenger.Register(Of QueryCurrentSessionIdMessage)(Me, AddressOf OnQueryCurrentSessionId)

        _messenger.Register(Of StartNewJournalSessionMessage)(Me, AddressOf OnStartNewJournalSession)
        _messenger.Register(Of RequestEditCurrentJournalSessionTitleMessage)(Me, AddressOf OnRequestEditCurrentJournalSessionTitle)
        _messenger.Register(Of StartNewJournalMessageResponseMessage)(Me, AddressOf OnStartNewJournalMessageResponseMessage)
        _messenger.Register(Of DeleteJournalSessionMessage)(Me, AddressOf OnDeleteJournalSession)
        _messenger.Register(Of SetCurrentJournalSessionTitleMessage)(Me, AddressOf OnSetCurrentJournalSessionTitle)
        _messenger.Register(Of ForceSaveCurrentJournalSessionSilentlyMessage)(Me, AddressOf OnForceSaveCurrentJournalSessionSilentlyMessage)
    End Sub

    Private Sub OnDeleteJournalSession(message As DeleteJournalSessionMessage)
        ' Only the session with the matching id is closed; other ids are ignored. The selection is
        ' cleared before the session, so no measurement of the disposed session stays selected.
        If CurrentSession IsNot Nothing AndAlso CurrentSession.Id = message.Content Then
            CurrentSession.Dispose()
            CurrentMeasurement = Nothing
            CurrentSession = Nothing
        End If
    End Sub

    Private Sub OnStartNewJournalMessageResponseMessage(message As StartNewJournalMessageResponseMessage)
        SetSessionAndMeasurement(message.Content)
    End Sub

    Private Sub OnRequestEditCurrentJournalSessionTitle(message As RequestEditCurrentJournalSessionTitleMessage)
        ' Shows a user-input toast prefilled with the current title; confirming records a
        ' telemetry event and applies the typed text through SetNewTitle. A current session is
        ' required, because its Title is read here.
        Dim toast = New ToastUserInput(My.Resources.ViewModelResources.Toast_EditSessionTitle_Title,
                                       Sub(i)
                                           Telemetry.Current.TrackEvent("Journal", "Command", "EditSessionTitle")
                                           SetNewTitle(i)
                                       End Sub,
                                       My.Resources.ViewModelResources.Toast_EditSessionTitle_PrimaryButton_Text,
                                       Nothing,
                                       My.Resources.ViewModelResources.Toast_DefaultCancelActionName_Text,
                                       CurrentSession.Title)
        _messenger.Send(New ShowToastMessage(toast))
    End Sub

    Private Sub OnSetCurrentJournalSessionTitle(message As SetCurrentJournalSessionTitleMessage)
        SetNewTitle(message.NewTitle)
    End Sub

    Private Sub OnQueryCurrentSessionId(message As QueryCurrentSessionIdMessage)
        ' Nothing for a Guid is Guid.Empty, and that is the value the callback receives when no
        ' session exists.
        Dim sessionId As Guid = Nothing
        If CurrentSession IsNot Nothing Then
            sessionId = CurrentSession.Id
        End If
        message.Content.Invoke(sessionId)
    End Sub

    Private Sub OnSelectProfileLibraryZipMessage(message As SelectProfileLibraryZipMessage)
        RequestFileNameFromUser("Select Proflie Library File (.zip)", "Accu-Gold Profile Library (*.zip)|*.zip",
                                message.SuccessCallback)
    End Sub

    Private Sub OnSelectMeasurementProfileFileMessage(message As SelectMeasurementProfileFileMessage)
        RequestFileNameFromUser("Select Measurement Profile File", "Accu-Gold Profiles (*.agp)|*.agp",
                                message.SuccessCallback)
    End Sub

    Private Sub OnSelectAgHostRawReplayDataFileMessage(message As SelectAgHostRawReplayDataFileMessage)
        ' The dialog opens in the TCP server's raw data recordings directory, and its filter also
        ' offers all files.
        RequestFileNameFromUser("Select Raw Data File",
                                "Accu-Gold Raw Data (*.agRaw)|*.agRaw|All Files (*.*)|*.*",
                                message.SuccessCallback, YukonTcpServer.RawDataRecordingsDirectory)
    End Sub

    Private Shared Sub RequestFileNameFromUser(dialogTitle As String, dialogFileFilter As String,
                                               onSuccessCallbackHandler As Action(Of String),
                                               Optional initialDialogDir As String = "")
        ' Shows a modal file dialog; the callback runs only when ShowDialog returns True, so
        ' cancelling or closing the dialog does nothing.
        Dim dialog As OpenFileDialog = New OpenFileDialog()
        dialog.Title = dialogTitle
        dialog.Filter = dialogFileFilter
        dialog.InitialDirectory = initialDialogDir
        Dim result As Boolean? = dialog.ShowDialog()

        If result.HasValue AndAlso result.Value Then
            onSuccessCallbackHandler(dialog.FileName)
        End If
    End Sub

    Private Sub OnAnnounceCurrentSessionAndMeasurementMessage(message As AnnounceCurrentSessionAndMeasurementMessage)
        ' Hands both current values to the requester's callback synchronously; either of them may
        ' be Nothing.
        message.Content.Invoke(CurrentSession, CurrentMeasurement)
    End Sub

    Private Sub OnOpenSession(msg As OpenSessionMessage)
        OpenSessionAsync()
    End Sub

    Private Sub OnOpenSessionFromFile(msg As OpenSessionFromFileMessage)
        OpenSessionAsync(msg.FilePath)
    End Sub

    Private Sub OnStartNewSession(msg As StartNewSessionMessage)
        StartNewSessionAsync()
    End Sub

    Private Function IsCurrentSessionJournalSession() As Boolean
        ' This is an exact type comparison, so only an instance whose runtime type is
        ' JournalSession counts, not a derived type.
        Return CurrentSession IsNot Nothing AndAlso CurrentSession.GetType() Is GetType(JournalSession)
    End Function

    Private Sub OnImportSession(msg As ImportSessionMessage)
        ImportSessionAsync()
    End Sub

    ''' <summary>
    ''' Any instance is accepted, including one that is not in the current session, or Nothing.
    ''' </summary>
    Private Sub OnChangeSelectedMeasurementRequestArrived(message As RequestChangeSelectedMeasurementMessage)
        CurrentMeasurement = message.Content
    End Sub

    Private Sub OnSelectMeasurementByIndex(message As RequestChangeSelectedMeasurementMessageByIndex)
        SelectMeasurementByIndex(message.Content)
    End Sub

    Private Sub SelectMeasurementByIndex(index As Integer)
        ' Out-of-range indices are ignored rather than clearing the selection: with three
        ' measurements, index 3 or -1 leaves CurrentMeasurement unchanged.
        If CurrentSession Is Nothing OrElse index > CurrentSession.Measurements.Items.Count - 1 OrElse index < 0 Then
            Return
        End If

        CurrentMeasurement = CurrentSession.Measurements.Items(index)
    End Sub

    Private Sub OnDeleteMeasurementRange(msg As DeleteMeasurementRangeMessage)
        DeleteMeasurementRange(msg.Content)
    End Sub

    Private Function GetChildMeasurements(parent As SingleMeasurement) As IEnumerable(Of SingleMeasurement)
        Dim childMeasurements = New List(Of SingleMeasurement)
        ' Children are matched by value: a measurement is a child when the data of its first
        ' MeasurementLink item equals the data of the parent's MeasurementId item. A parent
        ' without an id has no children.
        Dim parentMeasurementId As ValueOfMeasurementId = GetMeasurementId(parent)
        If parentMeasurementId Is Nothing Then
            Return childMeasurements
        End If

        ' Scans the whole session, so children are found whether or not they were part of the
        ' selection.
        For Each measurement As SingleMeasurement In _currentSession.Measurements.Items
            Dim measurementLinkItem As MeasurementItem = measurement.MeasurementItemCollection.Items(StandardItemTypes.MeasurementLink).FirstOrDefault()
            If measurementLinkItem IsNot Nothing Then
                Dim measurementLink As ValueOfMeasurementId = TryCast(measurementLinkItem.Result, ValueOfMeasurementId)
                If measurementLink IsNot Nothing AndAlso measurementLink.Data.Equals(parentMeasurementId.Data) Then
                    childMeasurements.Add(measurement)
                End If
            End If

        Next
        Return childMeasurements
    End Function

    Private Shared Function GetMeasurementId(measurement As SingleMeasurement) As ValueOfMeasurementId
        Dim result As ValueOfMeasurementId = Nothing
        ' Only the first MeasurementId item is used; a missing item, or a result of another type,
        ' yields Nothing.
        Dim measurementIdItem As MeasurementItem = measurement.MeasurementItemCollection.Items(StandardItemTypes.MeasurementId).FirstOrDefault()
        If measurementIdItem IsNot Nothing Then
            result = TryCast(measurementIdItem.Result, ValueOfMeasurementId)
        End If
        Return result
    End Function

    Private Sub DeleteMeasurementRange(measurements As IEnumerable(Of SingleMeasurement))

        ' Works in two passes: selected children whose parent is also selected are dropped, then
        ' each remaining measurement is expanded into all its session children followed by itself.
        ' For example, selecting A and its child A1, where A2 also links to A, gives the order A1,
        ' A2, A.
        Dim selection = RemoveChildrenFromSelection(measurements)
        Dim deleteAll = AddAllAvailableChildren(selection)

        ' Overwritten on each pass, so after the loop it holds the index that the last removed
        ' measurement had before its removal; it stays -1 when nothing is removed.
        Dim smallestIndex As Integer = -1

        For Each measurement As SingleMeasurement In deleteAll
            smallestIndex = measurement.Index
            ' The collection keeps an undo option for each removal, and each removal is announced
            ' separately.
            CurrentSession.Measurements.Items.RemoveWithUndoOption(measurement)
            _messenger.Send(New MeasurementRemovedFromSessionMessage(CurrentSession, measurement))
        Next

        ' Selects the position just before that index: an index of 4 selects index 3, while 0 or
        ' -1 selects index 0, provided that many items remain; otherwise the selection is cleared.
        Dim newIndex = If(smallestIndex <= 0, 0, smallestIndex - 1)

        If Not IsCurrentSessionEmpty() AndAlso newIndex >= 0 AndAlso newIndex < CurrentSession.Measurements.Items.Count Then
            CurrentMeasurement = CurrentSession.Measurements.Items(newIndex)
        Else
            CurrentMeasurement = Nothing
        End If

    End Sub

    Private Function RemoveChildrenFromSelection(measurements As IEnumerable(Of SingleMeasurement)) As List(Of SingleMeasurement)
        ' This is a lazy query, so the ids are recomputed from the original selection on each call
        ' to SelectionContainsParent.
        Dim selectionIds = measurements.Select(Function(s) GetMeasurementId(s))
        Dim selectionWithoutChildren As List(Of SingleMeasurement) = measurements.ToList()

        For Each measurement As SingleMeasurement In measurements
            Dim parent As MeasurementItem = GetParentLinkItem(measurement)
            ' A measurement counts as a child here only if it has a MeasurementLink item whose
            ' result is among the selection's ids.
            If parent IsNot Nothing AndAlso SelectionContainsParent(selectionIds, measurement) Then
                selectionWithoutChildren.Remove(measurement)
            End If
        Next

        Return selectionWithoutChildren
    End Function

    Private Function SelectionContainsParent(selectionIds As IEnumerable(Of ValueOfMeasurementId), m As SingleMeasurement) As Boolean
        ' Expects a MeasurementLink item to exist; RemoveChildrenFromSelection checks for it
        ' before calling.
        Return selectionIds.Contains(TryCast(GetParentLinkItem(m).Result, ValueOfMeasurementId))
    End Function

    Private Function GetParentLinkItem(measurement As SingleMeasurement) As MeasurementItem
        Return measurement.MeasurementItemCollection.Items(StandardItemTypes.MeasurementLink).FirstOrDefault()
    End Function

    Private Function AddAllAvailableChildren(measurements As List(Of SingleMeasurement)) As IEnumerable(Of SingleMeasurement)
        ' Each group lists the parent's children first and the parent last, so children are
        ' removed before the measurement they link to.
        Return measurements.SelectMany(Function(parent)
                                           Dim result = GetChildMeasurements(parent).ToList()
                                           result.Add(parent)
                                           Return result
                                       End Function)
    End Function

    Private Function IsCurrentSessionEmpty() As Boolean
        If CurrentSession Is Nothing Then Return True
        Return CurrentSession.Measurements.Items.Count = 0
    End Function

    Private Sub OnCurrentMeasurementRenewedAsync(message As CurrentMeasurementRenewed)
        ' The actual handling is queued to the UI thread through the dispatcher helper.
        _dispatcherHelper.CheckBeginInvokeOnUI(Sub() OnCurrentMeasurementRenewed(message.Content))
    End Sub

    Private Sub OnCurrentMeasurementRenewed(renewedMeasurement As SingleMeasurement)

        ' A Nothing payload is ignored.
        If renewedMeasurement Is Nothing Then Return

        ' With no session, a new one is started first so the measurement has a session to join.
        If CurrentSession Is Nothing Then
            StartNewSessionAsync()
        End If


        'If currently the same measurement got updated there is no need to add the measurement
        'in case it's a new one
        If CurrentMeasurement IsNot renewedMeasurement Then

            ' A repeated update of a measurement that is already listed but not selected only
            ' reselects it; the added and finished messages and the ROI extraction happen once,
            ' when the instance is first added. A measurement that is still running gets its
            ' finished handling later from the state-change handler, once it is current.
            If AddIfNotInList(renewedMeasurement, CurrentSession) Then
                _messenger.Send(New MeasurementAddedToSessionMessage(CurrentSession, renewedMeasurement))

                If renewedMeasurement.MeasurementState = MeasurementState.Finished Then
                    _messenger.Send(New NewMeasurementFinishedMessage(renewedMeasurement))
                    HandleProfileWithRoiMeasurement(renewedMeasurement)
                End If
            End If

            CurrentMeasurement = renewedMeasurement
        End If
    End Sub

    Private Shared Function AddIfNotInList(renewedMeasurement As SingleMeasurement, session As MeasurementSession) As Boolean
        ' Returns True only when the measurement was appended to the end of the session.
        If Not session.Measurements.Items.Contains(renewedMeasurement) Then
            session.Measurements.Items.Add(renewedMeasurement)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' If there is a ProfileWithRoi measurement, extract and add all child measurements. 
    ''' </summary>
    ''' <param name="measurement"></param>
    Private Sub HandleProfileWithRoiMeasurement(measurement As SingleMeasurement)

        If measurement Is Nothing Then Return

        ' Stays empty when there is no session, so nothing is announced.
        Dim measurementsToAddViewModel As New List(Of SingleMeasurement)

        If CurrentSession IsNot Nothing Then
            measurementsToAddViewModel = ExtractRoiMeasurementsAndAddToSession(measurement)
        End If

        measurementsToAddViewModel.ForEach(Sub(x)
                                               _messenger.Send(New MeasurementAddedToSessionMessage(CurrentSession, x))
                                           End Sub)
    End Sub

    Private Function ExtractRoiMeasurementsAndAddToSession(measurement As SingleMeasurement) As List(Of SingleMeasurement)
        ' The extractor builds child measurements from the profile measurement using the
        ' region-mode extraction configuration.
        Dim measurementsToAdd = New ProfileWithRoiMeasurementExtractor(New MeasurementCreatorConfigurationForRegionModeExtraction()).CreateRoiMeasurements _
                (measurement).ToList()

        For Each measurementToAdd In measurementsToAdd
            measurementToAdd = ItemTypesUpgrader.UpgradeMeasurement(measurementToAdd)

            ' Places each extracted measurement after its source, in extraction order: with the
            ' source at index 4, entries 0, 1 and 2 of the extracted list go to positions 5, 6 and
            ' 7.
            Dim iToAdd = measurement.Index() + measurementsToAdd.IndexOf(measurementToAdd) + 1
            CurrentSession.Measurements.Items.Insert(iToAdd, measurementToAdd)
        Next

        Return measurementsToAdd
    End Function

    Private Sub OnAssignCommentToMeasurementAsync(message As AssignCommentToMeasurementMessage)
        ' Writes to whichever measurement is selected; the two messages then let listeners refresh
        ' titles and session views.
        CommentsAccessor.WriteCommentToMeasurement(CurrentMeasurement, message.Content)
        _messenger.Send(New SessionTitleChangedMessage)
        _messenger.Send(New SessionChangedMessage(CurrentSession))
    End Sub

    Private Sub OnExtractedMeasurementByStartAndEndTimeAsync(message As ExtractMeasurementByStartAndEndTimeMessage)
        Dim range = message.Content
        Dim creator = New MeasurementCreatorConfigurationForExtraction()

        If CurrentMeasurement IsNot Nothing Then
            ' Item1 and Item2 of the tuple are the start and end of the range passed to
            ' CreateFromRoi.
            Dim newMeasurement = New MeasurementExtractor(CurrentMeasurement, creator).CreateFromRoi(range.Item1, range.Item2)
            newMeasurement = ItemTypesUpgrader.UpgradeMeasurement(newMeasurement)

            If CurrentSession IsNot Nothing Then
                ' The new measurement is inserted right after its source, announced through
                ' SessionChangedMessage, and then selected; without a session it is built but not
                ' stored.
                CurrentSession.Measurements.Items.Insert(CurrentMeasurement.Index + 1, newMeasurement)
                _messenger.Send(New SessionChangedMessage(CurrentSession))
                CurrentMeasurement = newMeasurement
            End If
        End If
    End Sub

    Private Sub OnRemoveBandwidthFilterMessage(msg As RemoveBandwidthFilterMessage)
        ' A new wrapper is built around the selected measurement for each request.
        GetWrapperForCurrentMeasurement().RemoveBandwidthFilter()
    End Sub

    Private Function GetWrapperForCurrentMeasurement() As IMeasurementWrapper
        Return New MeasurementWrapper(Me.CurrentMeasurement)
    End Function


    Private Sub OnSetBandwidthFilter(msg As SetBandwidthFilterMessage)
        GetWrapperForCurrentMeasurement().SetBandwidthFilterHertz(msg.Content)
    End Sub

    Private Sub OnCheckAppVersionUpdateMessage(msg As CheckAppVersionUpdateMessage)
        Dim updateChecker As New AutoUpdateChecker()
        updateChecker.LookForNewVersionOnline()
    End Sub

    Private Sub OnCloseApplicationMessage(msg As CloseApplicationMessage)
        ' Backups are cleared only on this message, which OnApplicationIsAboutToCloseAsync sends
        ' once the save decision allows closing.
        _backupSaver.ClearOnCleanExit()
    End Sub

    Private Sub OnApplicationIsAboutToClose(message As ApplicationIsAboutToCloseMessage)
        ' The returned task is not awaited, so this handler returns before saving or asking has
        ' finished.
        OnApplicationIsAboutToCloseAsync(message)
    End Sub

    Private Sub OnMeasurementBackupsFound(measurements As IEnumerable(Of SingleMeasurement))
        ' The backup saver calls this with recovered measurements; when there are any, the first
        ' session measurement is selected and ROI child measurements are extracted for each
        ' recovered one.
        If measurements.Count > 0 Then
            SelectMeasurementByIndex(0)

            If CurrentSession IsNot Nothing Then
                For Each m In measurements
                    ExtractRoiMeasurementsAndAddToSession(m)
                Next

            End If
        End If
    End Sub

    Private Sub OnFullResolutionWaveAvailableMessage(msg As FullResolutionWaveAvailableMessage)
        If CurrentSession Is Nothing Then
            Return
        End If

        ' Matches the incoming wave data to session measurements by the raw id that the device
        ' attached to them.
        Dim measurements = GetItemsWithSameYukonId(msg)
        Dim itemsToAdd = msg.WaveItems.Items.Select(Function(item) item)
        Dim fullResWaves = msg.WaveItems.Items.Where(Function(item) item.Result.GetType() Is GetType(ValueOfWave)).Select(Function(item) item)

        ' With exactly one match, every item in the message is added; with several matches, each
        ' gets only the items whose result is a ValueOfWave; with no match, nothing happens. The
        ' queries are lazy, so Count and First re-evaluate them.
        If measurements.Count = 1 Then
            TryToAddWave(itemsToAdd, measurements.First())
        Else
            For Each m In measurements
                TryToAddWave(fullResWaves, m)
            Next
        End If
    End Sub

    Private Sub TryToAddWave(waveItems As IEnumerable(Of MeasurementItem), measurement As SingleMeasurement)

        ' An empty item set marks the measurement with a FullResolutionWaveIsMissing flag set to
        ' True instead.
        If waveItems.Count > 0 Then
            measurement.MeasurementItemCollection.AddOrSetRange(waveItems)
        Else
            Call New MeasurementManipulator(measurement). _
                GetOrCreateItemWithValue _
                    (ItemTypes.FullResolutionWaveIsMissing, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice,
                     New ValueOfBoolean(True))
        End If

        ' The selection message is also sent explicitly, because the setter stays silent when this
        ' measurement was already selected, and listeners still need to learn about the new items.
        CurrentMeasurement = measurement

        _messenger.Send(New SelectedMeasurementChangedMessage(measurement))
        _messenger.Send(New SessionTitleChangedMessage)

    End Sub

    Private Function GetPrivateHashCode() As Integer
        ' The value is drawn once, between 0 and 10000, and then reused; a draw of 0 is drawn
        ' again on the next call. It only tags log entries from this instance.
        If _privateHashCode = 0 Then
            _privateHashCode = CInt(New Random().NextDouble() * 10000)
        End If

        Return _privateHashCode
    End Function

    Private Function GetItemsWithSameYukonId(msg As FullResolutionWaveAvailableMessage) As IEnumerable(Of SingleMeasurement)
        ' Only measurements holding a NuggetRawId item are compared; the first such item's data is
        ' converted with CInt and compared with the message's raw id.
        Return CurrentSession.Measurements.Items.Where(Function(item) item.MeasurementItemCollection.ItemTypes.Contains(ItemTypes.NuggetRawId)).Where(Function(item) CInt(item.MeasurementItemCollection.Items(ItemTypes.NuggetRawId).FirstOrDefault.Result.Data) = msg.YukonRawId).Select(Function(item) item)
    End Function

    Private Async Sub OnForceSaveCurrentJournalSessionSilentlyMessage(message As ForceSaveCurrentJournalSessionSilentlyMessage)

        If IsCurrentSessionJournalSession Then
            Dim success = Await SessionSaver.ForceSaveSilentlyAsync(_fileSystem, CurrentSession)
            If success Then
                _messenger.Send(New JournalSessionSavedMessage(CurrentSession))
            End If
        End If

        ' Runs after the save attempt whether or not it succeeded, or straight away for a
        ' non-journal session, so the requester always gets its continuation.
        message.Execute()

    End Sub

    Private Async Sub SetNewTitle(newTitle As String)

        ' Unchanged titles and non-journal sessions are ignored. The title is set before the save
        ' so the saved file carries it, and the title-changed message goes out even if the save
        ' fails.
        If newTitle <> CurrentSession.Title AndAlso IsCurrentSessionJournalSession() Then
            CurrentSession.Title = newTitle
            Dim success As Boolean = Await SessionSaver.SaveSilentlyAsync(_fileSystem, CurrentSession)
            If success Then
                _messenger.Send(New JournalSessionSavedMessage(CurrentSession))
            End If
            _messenger.Send(New SessionTitleChangedMessage)

        End If

    End Sub

    Private Async Sub OnOpenJournalSession(msg As OpenJournalSessionMessage)

        ' Leaving a journal session saves it silently and carries on even if saving fails; any
        ' other session prompts the user, and a False answer cancels the open.
        If IsCurrentSessionJournalSession() Then
            Dim success As Boolean = Await SessionSaver.SaveSilentlyAsync(_fileSystem, CurrentSession)

            If success Then
                _messenger.Send(New JournalSessionSavedMessage(CurrentSession))
            End If

        Else
            If Not Await SessionSaver.AskForStudySavingIfNecessaryAsync(_fileSystem, CurrentSession) Then
                Return
            End If
        End If

        Try
            Dim openedJournalSession As MeasurementSession

            ' Recording is asked to stop before the session is replaced.
            _messenger.Send(New TryRequestStopRecordingMessage())
            If _fileSystem.File.Exists(msg.FilePath) Then
                openedJournalSession = Await SessionLoader.OpenSession(msg.FilePath)
            Else
                ' For a path that does not exist, a new journal session is requested;
                ' openedJournalSession is assigned only if the recipient calls the callback during
                ' Send.
                _messenger.Send(New StartNewJournalSessionRequestMessage(Sub(js) openedJournalSession = js))
            End If

            ' The opened session is converted to a journal session in the default workspace; a
            ' Nothing result leaves the current session in place.
            Dim jsOpened As JournalSession = openedJournalSession.ToJournalSession(JournalDefinitions.JournalDefaultWorkspace)
            If jsOpened Is Nothing Then
                Return
            End If

            SetSessionAndMeasurement(jsOpened)
            _messenger.Send(New JournalSessionOpenedMessage(jsOpened.Id))

        Catch e As Exception
            ' Any failure, including one thrown by the loader or the conversion, is logged as a
            ' warning and shown as a toast.
            Log.Warn("Error while opening journal session", e)
            _messenger.Send(New ShowToastMessage(New ToastFail(My.Resources.ViewModelResources.Toast_LoadSessionError_Title,
                                                               ToastClosingMode.WithUserConfirmation)))
        End Try

    End Sub

    ''' <summary>
    ''' Starting a journal session follows the same save-or-ask rule; a cancelled prompt keeps the
    ''' current session.
    ''' </summary>
    Private Async Sub OnStartNewJournalSession(message As StartNewJournalSessionMessage)
        If IsCurrentSessionJournalSession Then
            Dim success As Boolean = Await SessionSaver.SaveSilentlyAsync(_fileSystem, CurrentSession)

            If success Then
                _messenger.Send(New JournalSessionSavedMessage(CurrentSession))
            End If

        Else
            If Not Await SessionSaver.AskForStudySavingIfNecessaryAsync(_fileSystem, CurrentSession) Then
                Return
            End If
        End If

        ' The old session is disposed before the request, and the callback installs its
        ' replacement through SetSessionAndMeasurement.
        CurrentSession?.Dispose()
        _messenger.Send(New StartNewJournalSessionRequestMessage(AddressOf SetSessionAndMeasurement))
    End Sub

    ''' <summary>
    ''' Opens a saved measurement session.
    ''' </summary>
    Private Async Sub OpenSessionAsync(Optional filePath As String = "")
        If IsCurrentSessionJournalSession() Then
            Dim success As Boolean = Await SessionSaver.SaveSilentlyAsync(_fileSystem, CurrentSession)

            If success Then
                _messenger.Send(New JournalSessionSavedMessage(CurrentSession))
            End If

        Else
            If Not Await SessionSaver.AskForStudySavingIfNecessaryAsync(_fileSystem, CurrentSession) Then
                Return
            End If
        End If

        Try
            ' When the loader returns Nothing, the current session is kept.
            Dim openedSession As MeasurementSession = Await SessionLoader.OpenSession(filePath)
            openedSession = If(TryCast(openedSession, JournalSession), openedSession)

            If openedSession Is Nothing Then
                Return
            End If

            SetSessionAndMeasurement(openedSession)

            ' Journal sessions announce their id; other sessions announce their file name.
            If openedSession.GetType() Is GetType(JournalSession) Then
                _messenger.Send(New JournalSessionOpenedMessage(openedSession.Id))
            Else
                _messenger.Send(New SessionOpenedMessage(openedSession.FileName))
            End If


        Catch ex As Exception
            Log.Warn("Error while opening session", ex)
            _messenger.Send(New ShowToastMessage(New ToastFail(My.Resources.ViewModelResources.Toast_LoadSessionError_Title,
                                                               ToastClosingMode.WithUserConfirmation)))
        End Try
    End Sub

    ''' <summary>
    ''' Creates a plain, non-journal session titled New after the same save-or-ask rule.
    ''' </summary>
    Private Async Function StartNewSessionAsync() As Task

        If IsCurrentSessionJournalSession Then
            Dim success As Boolean = Await SessionSaver.SaveSilentlyAsync(_fileSystem, CurrentSession)

            If success Then
                _messenger.Send(New JournalSessionSavedMessage(CurrentSession))
            End If

        Else
            If Not Await SessionSaver.AskForStudySavingIfNecessaryAsync(_fileSystem, CurrentSession) Then
                Return
            End If
        End If

        ' The old session is captured, disposed and then replaced; until SetSessionAndMeasurement
        ' runs, CurrentSession still refers to the disposed instance.
        Dim disposeSession As MeasurementSession = CurrentSession

        Dim newSession = New MeasurementSession(New MeasurementCollection, "New")
        disposeSession?.Dispose()
        SetSessionAndMeasurement(newSession)
    End Function

    Private Async Sub ImportSessionAsync()
        Dim countOfMeasurements As Integer
        Try
            If CurrentSession Is Nothing Then
                StartNewSessionAsync()
            End If

            ' Importing works on a new session that shares the current measurement collection and
            ' file name, with its measurement count taken beforehand.
            Dim newSession As New MeasurementSession(CurrentSession.Measurements, CurrentSession.FileName)
            countOfMeasurements = newSession.Measurements.Items.Count
            Dim loadedSession As MeasurementSession = Await SessionImporter.ImportSession(newSession)

            ' Only an import that adds measurements replaces the session: 5 measurements before
            ' and 8 after switches to the imported session, while 5 before and 5 after leaves
            ' everything as it is.
            If loadedSession.Measurements.Items.Count > countOfMeasurements Then
                SetSessionAndMeasurement(loadedSession)
            End If

        Catch ex As Exception
            Log.Warn("Error while importing session", ex)
            _messenger.Send _
                (New ShowToastMessage _
                    (New ToastFail(My.Resources.ViewModelResources.Toast_ImportSessionError_Title, ToastClosingMode.WithUserConfirmation)))
        End Try
    End Sub

    ''' <summary>
    ''' Handles state changes of whichever measurement _currentMeasurement holds at that moment. The
    ''' finished measurement is captured before awaiting, so a selection change during the await
    ''' does not alter what is reported.
    ''' </summary>
    Private Async Sub CurrentMeasurementMeasurementStateChanged(sender As Object, e As MeasurementStateChangedEventArgs) Handles _currentMeasurement.MeasurementStateChanged
        If e.NewState = MeasurementState.Finished Then
            Try
                Dim measurement = CurrentMeasurement
                ' Finished measurements are logged to CSV first, on the thread that raised the
                ' event.
                CsvMeasurementLogger.Default.LogMeasurement(measurement)
                'Delay an extra time to avoid the popup jumping
                Await _dispatcherHelper.RunAsync(
                    Sub()
                        Log.Debug("Model: CurrentMeasurement Finished")
                        _messenger.Send(New SelectedMeasurementChangedMessage(measurement))
                        _messenger.Send(New NewMeasurementFinishedMessage(measurement))
                        HandleProfileWithRoiMeasurement(measurement)
                    End Sub)
            Catch ex As Exception
                Throw
            End Try
        End If
    End Sub

    Private Async Function OnApplicationIsAboutToCloseAsync(message As ApplicationIsAboutToCloseMessage) As Task

        ' A changed journal session is saved silently, and the application closes whether or not
        ' the save worked.
        If IsCurrentSessionJournalSession() AndAlso CurrentSession.SessionHasChanged Then
            Dim success = Await SessionSaver.SaveSilentlyAsync(_fileSystem, CurrentSession)
            If success Then
                _messenger.Send(New JournalSessionSavedMessage(CurrentSession))
            End If

            _messenger.Send(New CloseApplicationMessage)
        Else

            ' Anything else, including an unchanged journal session, goes through the save prompt:
            ' True lets the close continue through CloseApplicationMessage, and False is passed
            ' back with message.Execute(True).
            Dim respond = Await SessionSaver.AskForStudySavingIfNecessaryAsync(_fileSystem, CurrentSession)
            If respond Then
                _messenger.Send(New CloseApplicationMessage)
            Else
                message.Execute(True)
            End If

        End If

    End Function
End Class
