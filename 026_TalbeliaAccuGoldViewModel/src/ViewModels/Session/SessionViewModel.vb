' Backs the session view. It mirrors the current measurement session and selected measurement,
' exposes navigation, delete, undo, export and title-edit commands, and keeps an attached grid
' view model in step. Most user actions do not change the session directly; they send request
' messages through the messenger. The resulting notifications (selection changed, session changed,
' measurement added or removed) arrive at handlers registered in InitMessaging, which update the
' fields, raise property changes and forward the change to the grid. SetGridViewModel must be
' called before any grid-touching handler or command runs, because the GridViewModel property
' throws while no grid is attached.
Imports System.ComponentModel
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports GalaSoft.MvvmLight.Threading
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Converters
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Session
Imports Talbelia.AccuGold.ViewModel.Helpers.Session
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Main

Namespace ViewModels.Session
    Public Class SessionViewModel
        Inherits ContentViewModelBase

        Private Shared ReadOnly Log As New Logger(GetType(SessionViewModel).FullName)

        Private ReadOnly _profileCollection As ViewingProfileCollectionViewModel
        ''' <summary>
        ''' Set only by SetGridViewModel. It is read through the GridViewModel property, so a
        ''' missing grid fails with ArgumentNullException rather than a null dereference.
        ''' </summary>
        Private _gridViewModel As GridViewModel

        Private _session As MeasurementSession
        Private _sessionExporterFactory As ICreateSessionExporters
        Private _selectedMeasurement As SingleMeasurement
        Private _includeHeaderInClipboardCopy As Boolean
        ''' <summary>
        ''' Guards Dispose so the exporter factory is disposed at most once.
        ''' </summary>
        Private _isDisposed As Boolean

        Private _navigateToPreviousMeasurementCommand As RelayCommand
        Private _navigateToNextMeasurementCommand As RelayCommand
        Private _exportSessionToExcelCommand As RelayCommand
        Private _deleteSelectedMeasurementCommand As RelayCommand
        Private _undoDeleteMeasurementCommand As RelayCommand
        Private _openSettingsMenuCommand As RelayCommand
        Private _deleteMultipleMeasurementsCommand As UICommand
        Private _updateDeleteMultipleMeasurementsCommand As RelayCommand
        Private _editJournalSessionTitleCommand As RelayCommand

        Private ReadOnly Property GridViewModel As GridViewModel
            Get
                If _gridViewModel Is Nothing Then
                    Throw New ArgumentNullException("GridViewModel")
                End If
                Return _gridViewModel
            End Get
        End Property

        ''' <summary>
        ''' Overridden to Nothing, so this content supplies no header of its own.
        ''' </summary>
        Public Overrides Property Header As Header.HeaderBase = Nothing

#Region "Properties"

        ''' <summary>
        ''' True only when a session is set and it holds at least one measurement.
        ''' </summary>
        Public ReadOnly Property CanScrollInSession As Boolean
            Get
                If _session IsNot Nothing AndAlso _session.Measurements.Items.Count > 0 Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        Public ReadOnly Property SessionTitle As String
            Get
                ' Journal sessions get a composed title. Any other session is passed as a whole to
                ' the short-file-name converter, and the result is cast to a string.
                If IsJournalSession Then
                    Return GetJournalSessionTitle(DirectCast(_session, JournalSession))
                Else
                    Return CStr((New FullFileNameToShortFileName).Convert(_session, Nothing, Nothing, Nothing))
                End If
            End Get
        End Property

        ''' <summary>
        ''' Builds the displayed journal title. An explicit title wins. An untitled session with 5
        ''' measurements shows "5 " followed by the localized measurements label, and an empty
        ''' untitled session shows the new-session name. " *" is appended while SessionHasChanged is
        ''' set, for example "5 measurements *".
        ''' </summary>
        Private Shared Function GetJournalSessionTitle(session As JournalSession) As String
            Dim result As String = session.Title
            If String.IsNullOrEmpty(session.Title) Then
                Dim measurementCount = session.Measurements.Items.Count
                If measurementCount > 0 Then
                    result = $"{measurementCount} {My.Resources.ViewModelResources.AppMenu_Journal_SessionMetaData_MeasurementsLabel_Text}"
                Else
                    result = My.Resources.ViewModelResources.NewSessionDefaultName
                End If
            End If
            If session.SessionHasChanged Then
                Return $"{result} *"
            End If
            Return result
        End Function

        Public Property Session As MeasurementSession
            Get
                Return _session
            End Get
            Set(value As MeasurementSession)
                ' Compares references, so notifications and command re-evaluation happen only when
                ' a different session object arrives.
                If value IsNot _session Then
                    _session = value
                    RaisePropertyChanged(Nameof(Session))
                    RaisePropertyChanged(NameOf(CanScrollInSession))
                    RaisePropertyChanged(NameOf(SelectedMeasurementIndex))
                    RaisePropertyChanged(NameOf(IsJournalSession))
                    NavigateToNextMeasurementCommand.RaiseCanExecuteChanged()
                    NavigateToPreviousMeasurementCommand.RaiseCanExecuteChanged()
                End If
                ' Raised even for the same session object. The added and removed handlers reassign
                ' the current session after its contents changed, and both titles depend on count,
                ' title and the changed flag.
                RaisePropertyChanged(Nameof(SessionTitle))
                RaisePropertyChanged(Nameof(JournalSessionTitle))
            End Set
        End Property

        Public Property SelectedMeasurement As SingleMeasurement
            Get
                Return _selectedMeasurement
            End Get
            Set(value As SingleMeasurement)
                ' Nothing is ignored, so this setter never clears the selection; only
                ' OnSelectedMeasurementChanged can.
                If value IsNot _selectedMeasurement AndAlso value IsNot Nothing Then
                    _selectedMeasurement = value
                    RaisePropertyChanged(Nameof(SelectedMeasurement))
                    RaisePropertyChanged(NameOf(SelectedMeasurementIndex))
                    RaisePropertyChanged(NameOf(CanScrollInSession))
                    DeleteSelectedMeasurementCommand.RaiseCanExecuteChanged()
                    ' The field is already updated locally before the request is broadcast to
                    ' other listeners.
                    MessengerInstance.Send(Of RequestChangeSelectedMeasurementMessage)(New RequestChangeSelectedMeasurementMessage(value))
                End If
            End Set
        End Property

        ''' <summary>
        ''' One-based position for the view: the zero-based Index plus one, or 0 with no selection.
        ''' </summary>
        Public Property SelectedMeasurementIndex As Double
            Get
                If _selectedMeasurement IsNot Nothing Then
                    Return _selectedMeasurement.Index + 1
                End If
                Return 0
            End Get
            Set(value As Double)
                ' Converts back to a zero-based index, dropping fractions: a value of 3.7 gives
                ' Floor(2.7) = 2. This setter only sends a request and leaves _selectedMeasurement
                ' unchanged.
                Dim newIndex As Integer = CInt(Math.Floor(value - 1))
                If _selectedMeasurement IsNot Nothing Then
                    ' Skips the request when the position already matches. With no selection, a
                    ' request is always sent.
                    If newIndex <> _selectedMeasurement.Index Then
                        MessengerInstance.Send(Of RequestChangeSelectedMeasurementMessageByIndex)(
                            New RequestChangeSelectedMeasurementMessageByIndex(newIndex))
                    End If
                Else
                    MessengerInstance.Send(Of RequestChangeSelectedMeasurementMessageByIndex)(
                        New RequestChangeSelectedMeasurementMessageByIndex(newIndex))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Only stored and notified here; this class does not read it.
        ''' </summary>
        Public Property IncludeHeaderInClipboardCopy As Boolean
            Get
                Return _includeHeaderInClipboardCopy
            End Get
            Set(value As Boolean)
                _includeHeaderInClipboardCopy = value
                RaisePropertyChanged(Nameof(IncludeHeaderInClipboardCopy))
            End Set
        End Property

        ''' <summary>
        ''' Title for editing. It is empty for non-journal sessions, and an untitled journal session
        ''' gets the edit placeholder rather than the count-based name used by SessionTitle.
        ''' </summary>
        Public ReadOnly Property JournalSessionTitle As String
            Get
                If Not IsJournalSession Then
                    Return String.Empty
                ElseIf String.IsNullOrEmpty(_session.Title) Then
                    Return My.Resources.ViewModelResources.NewJournalSessionEditDefaultName
                Else
                    Return _session.Title
                End If
            End Get
        End Property

        Public ReadOnly Property IsJournalSession As Boolean
            Get
                ' Requires an exact type match, so a type derived from JournalSession does not
                ' count as a journal session.
                Return _session IsNot Nothing AndAlso _session.GetType() Is GetType(JournalSession)
            End Get
        End Property

        Public ReadOnly Property NavigateToPreviousMeasurementCommand As RelayCommand
            Get
                Return _navigateToPreviousMeasurementCommand
            End Get
        End Property

        Public ReadOnly Property NavigateToNextMeasurementCommand As RelayCommand
            Get
                Return _navigateToNextMeasurementCommand
            End Get
        End Property

        Public ReadOnly Property DeleteSelectedMeasurementCommand As RelayCommand
            Get
                Return _deleteSelectedMeasurementCommand
            End Get
        End Property

        Public ReadOnly Property UndoDeleteMeasurementCommand As RelayCommand
            Get
                Return _undoDeleteMeasurementCommand
            End Get
        End Property

        Public ReadOnly Property ExportSessionToExcelCommand As RelayCommand
            Get
                Return _exportSessionToExcelCommand
            End Get
        End Property

        Public ReadOnly Property OpenSettingsMenuCommand As RelayCommand
            Get
                Return _openSettingsMenuCommand
            End Get
        End Property

        Public ReadOnly Property DeleteMultipleMeasurementsCommand As UICommand
            Get
                Return _deleteMultipleMeasurementsCommand
            End Get
        End Property

        Public ReadOnly Property UpdateDeleteMultipleMeasurementsCommand As RelayCommand
            Get
                Return _updateDeleteMultipleMeasurementsCommand
            End Get
        End Property

        Public ReadOnly Property EditJournalSessionTitleCommand As RelayCommand
            Get
                Return _editJournalSessionTitleCommand
            End Get
        End Property

        ''' <summary>
        ''' Stores the dependencies first. In design mode it returns before InitCommands and
        ''' InitMessaging, so all command properties stay Nothing and no messages are received.
        ''' </summary>
        Public Sub New(ByVal sessionExporterFactory As ICreateSessionExporters,
                       ByVal messenger As IMessenger,
                       ByVal profileCollection As ViewingProfileCollectionViewModel)
            MyBase.New(messenger)
            _profileCollection = profileCollection
            _sessionExporterFactory = sessionExporterFactory

            If IsInDesignMode Then
                Exit Sub
            End If
            InitCommands()
            InitMessaging()
        End Sub

        Public Sub New(ByVal messenger As IMessenger, ByVal profileCollection As ViewingProfileCollectionViewModel)
            ' Convenience overload that builds a SessionExporterFactory on the same messenger.
            Me.New(New SessionExporterFactory(messenger), messenger, profileCollection)
        End Sub

#End Region

        ''' <summary>
        ''' Switches grids: the previous grid is deactivated before the new one is activated, and
        ''' the new grid gets callbacks that read this view model's live session and selection on
        ''' each call. Passing Nothing throws from the GridViewModel property after the old grid has
        ''' already been deactivated.
        ''' </summary>
        Public Sub SetGridViewModel(ByVal newGridViewModel As GridViewModel)
            If _gridViewModel IsNot Nothing Then
                _gridViewModel.DeactivateInteractions()
            End If
            _gridViewModel = newGridViewModel
            GridViewModel.ActivateInteractions()
            GridViewModel.GetSessionMeasurements = AddressOf GetSessionMeasurements
            GridViewModel.GetSelectedMeasurement = Function() Me.SelectedMeasurement
        End Sub

        ''' <summary>
        ''' Reads the current session on every call, so a session must be set.
        ''' </summary>
        Private Function GetSessionMeasurements() As IEnumerable(Of SingleMeasurement)
            Return _session.Measurements.Items
        End Function

#Region "Command Initialization"

        ''' <summary>
        ''' Creates all commands; the tracking ones carry a category and action name.
        ''' Delete-multiple reuses CanDeleteSelectedMeasurement and starts with the single-delete
        ''' label and tooltip until a selection update replaces them.
        ''' </summary>
        Private Sub InitCommands()
            _navigateToPreviousMeasurementCommand = New TrackingRelayCommand(AddressOf OnNavigateToPreviousMeasurement, AddressOf CanNavigateToPreviousMeasurement, "SessionListViewModel", "NavigateToPreviousMeasurement")
            _navigateToNextMeasurementCommand = New TrackingRelayCommand(AddressOf OnNavigateToNextMeasurement, AddressOf CanNavigateToNextMeasurement, "SessionListViewModel", "NavigateToNextMeasurement")
            _exportSessionToExcelCommand = New TrackingRelayCommand(AddressOf OnExportSessionToExcel, AddressOf CanExportSessionToExcel, "SessionListViewModel", "ExportSessionToExcel")
            _deleteSelectedMeasurementCommand = New TrackingRelayCommand(AddressOf OnDeleteSelectedMeasurement, AddressOf CanDeleteSelectedMeasurement, "SessionListViewModel", "DeleteSelectedMeasurement")
            _undoDeleteMeasurementCommand = New TrackingRelayCommand(AddressOf OnUndoDeleteMeasurement, AddressOf CanUndoDeleteMeasurement, "SessionListViewModel", "UndoDeleteMeasurement")
            _openSettingsMenuCommand = New TrackingRelayCommand(AddressOf OnOpenSettingsMenu, "SessionListViewModel", "OpenUnitsMenu")
            Dim trackingDeleteMultipleMeasurementsCommand = New TrackingRelayCommand(AddressOf OnDeleteMultipleMeasurements, AddressOf CanDeleteSelectedMeasurement, "SessionListViewModel", "DeleteMultipleMeasurements")
            _deleteMultipleMeasurementsCommand = New UICommand(trackingDeleteMultipleMeasurementsCommand, My.Resources.ViewModelResources.SessionView_DeleteMultipleButton_DeleteSingle_Content, My.Resources.ViewModelResources.SessionView_DeleteMultipleButton_DeleteSingle_Tooltip, True)
            _updateDeleteMultipleMeasurementsCommand = New RelayCommand(AddressOf OnUpdateDeleteMultipleMeasurementsLabel)

            _editJournalSessionTitleCommand = New RelayCommand(AddressOf OnEditJournalSessionTitle)
        End Sub

#End Region

#Region "Command Actions"

        Private Sub OnEditJournalSessionTitle()
            MessengerInstance.Send(New RequestEditCurrentJournalSessionTitleMessage())
        End Sub

        Private Sub OnNavigateToPreviousMeasurement()
            ' The guard protects the Index access below. Navigation is only requested here, never
            ' applied.
            If Not CanNavigateToPreviousMeasurement() Then Exit Sub

            ' Example: a selected Index of 3 requests index 2; at Index 0 the guard stops the
            ' request.
            MessengerInstance.Send(New RequestChangeSelectedMeasurementMessageByIndex(_selectedMeasurement.Index - 1))
        End Sub

        Private Function CanNavigateToPreviousMeasurement() As Boolean
            Dim result As Boolean = False

            If _selectedMeasurement IsNot Nothing Then
                If _selectedMeasurement.Index > 0 Then
                    result = True
                End If
            End If

            Return result
        End Function

        Private Sub OnNavigateToNextMeasurement()
            If Not CanNavigateToNextMeasurement() Then Exit Sub

            MessengerInstance.Send(New RequestChangeSelectedMeasurementMessageByIndex(_selectedMeasurement.Index + 1))
        End Sub

        Private Function CanNavigateToNextMeasurement() As Boolean
            Dim result As Boolean = False

            If _selectedMeasurement IsNot Nothing AndAlso _session IsNot Nothing Then
                ' Example: with 5 measurements, Index 3 passes (4 > 3), while Index 4, the last,
                ' does not.
                If _session.Measurements.Items.Count - 1 > _selectedMeasurement.Index Then
                    result = True
                End If
            End If

            Return result
        End Function

        Private Sub OnExportSessionToExcel()
            If Not CanExportSessionToExcel() Then Exit Sub

            ExportSessionToExcel()
        End Sub

        Private Function CanExportSessionToExcel() As Boolean
            Dim result As Boolean = False

            If _session IsNot Nothing AndAlso _session.Measurements.Items.Count <> 0 Then
                result = True
            End If

            Return result
        End Function

        Private Sub ExportSessionToExcel()
            ' The header flag is the inverse of the grid's IsUnitVisibleInHeader. The export
            ' covers every measurement in the session, not just the grid selection, and uses the
            ' grid's selected profile.
            Dim exporter = _sessionExporterFactory.CreateExporterWithHeader(Not GridViewModel.IsUnitVisibleInHeader)
            Dim profile = GridViewModel.SelectedProfile
            exporter.ExportSessionToExcel(_session.Measurements.Items, profile)
        End Sub

        Private Sub OnDeleteSelectedMeasurement()
            If Not CanDeleteSelectedMeasurement() Then Exit Sub
            ' Deletion is only requested through DeleteMeasurementRangeMessage. This view model
            ' reacts to removals in OnMeasurementRemovedFromSessionMessage.
            DeleteMeasurements({_selectedMeasurement})
        End Sub

        Private Sub OnDeleteMultipleMeasurements()
            If Not CanDeleteSelectedMeasurement() Then Exit Sub
            Dim selectedMeasurements = GridViewModel.GetSelectedMeasurements()
            DeleteMultipleMeasurements(selectedMeasurements)
        End Sub

        ''' <summary>
        ''' Removes duplicates and always includes the currently selected measurement. A grid
        ''' selection of {A, B, B} with C selected sends {A, B, C}; if C is already in the list, it
        ''' is not added twice.
        ''' </summary>
        Private Sub DeleteMultipleMeasurements(measurements As IEnumerable(Of SingleMeasurement))
            Dim selectedMeasurementsInSession As List(Of SingleMeasurement) = measurements.Distinct.ToList()
            If Not selectedMeasurementsInSession.Contains(_selectedMeasurement) Then
                selectedMeasurementsInSession.Add(_selectedMeasurement)
            End If
            DeleteMeasurements(selectedMeasurementsInSession)
        End Sub

        Private Sub OnUpdateDeleteMultipleMeasurementsLabel()
            ' Queued on the UI dispatcher, so the grid selection is read and the command label is
            ' set there rather than on the caller's thread.
            DispatcherHelper.RunAsync(Sub()
                                          Dim selectedMeasurements = GridViewModel.GetSelectedMeasurements()
                                          UpdateDeleteMultipleMeasurementsLabelFromSelection(selectedMeasurements)
                                      End Sub)
        End Sub

        Private Sub UpdateDeleteMultipleMeasurementsLabelFromSelection(measurements As IEnumerable(Of SingleMeasurement))
            ' Counts distinct items only.
            Dim selectedMeasurementsCount As Integer = measurements.Distinct.ToList.Count

            ' With no session, the nullable comparison is not True and the code falls through.
            ' Example with 10 measurements: 10 selected shows the delete-all text, 3 selected
            ' shows the delete-multiple text formatted with 3, and 0 or 1 selected shows the
            ' single-delete text.
            If selectedMeasurementsCount = _session?.Measurements.Items.Count Then
                DeleteMultipleMeasurementsCommand.Label = My.Resources.ViewModelResources.SessionView_DeleteMultipleButton_DeleteAll_Content
                DeleteMultipleMeasurementsCommand.Tooltip = My.Resources.ViewModelResources.SessionView_DeleteMultipleButton_DeleteAll_Tooltip
            Else
                If selectedMeasurementsCount > 1 Then
                    DeleteMultipleMeasurementsCommand.Label = String.Format(My.Resources.ViewModelResources.SessionView_DeleteMultipleButton_DeleteMultiple_Content, selectedMeasurementsCount)
                    DeleteMultipleMeasurementsCommand.Tooltip = String.Format(My.Resources.ViewModelResources.SessionView_DeleteMultipleButton_DeleteMultiple_Tooltip, selectedMeasurementsCount)
                Else
                    DeleteMultipleMeasurementsCommand.Label = My.Resources.ViewModelResources.SessionView_DeleteMultipleButton_DeleteSingle_Content
                    DeleteMultipleMeasurementsCommand.Tooltip = My.Resources.ViewModelResources.SessionView_DeleteMultipleButton_DeleteSingle_Tooltip
                End If
            End If

        End Sub

        Private Sub DeleteMeasurements(measurements As IEnumerable(Of SingleMeasurement))
            MessengerInstance.Send(New DeleteMeasurementRangeMessage(measurements))
        End Sub

        ''' <summary>
        ''' Shared by single and multiple delete; both need only a current selection.
        ''' </summary>
        Private Function CanDeleteSelectedMeasurement() As Boolean
            Dim result As Boolean = True

            If _selectedMeasurement Is Nothing Then
                result = False
            End If

            Return result
        End Function

        Private Sub OnUndoDeleteMeasurement()
            If Not CanUndoDeleteMeasurement() Then Exit Sub

            ' Restores the last removed measurement and keeps it for reselection.
            Dim undoMeasurement = _session.Measurements.Items.UndoRemove()

            ' This view model is itself registered for SessionChangedMessage, so its handler
            ' reassigns the session and rebuilds the grid before the restored item is selected.
            MessengerInstance.Send(Of SessionChangedMessage)(New SessionChangedMessage(_session))

            ' Goes through the setter, which broadcasts the selection request. A Nothing result
            ' leaves the selection unchanged.
            SelectedMeasurement = undoMeasurement
        End Sub

        Private Function CanUndoDeleteMeasurement() As Boolean
            Dim result As Boolean = False

            If _session IsNot Nothing Then
                result = _session.Measurements.Items.CanUndoRemove()
            End If

            Return result
        End Function

        Private Sub OnOpenSettingsMenu()
            MessengerInstance.Send(Of ShowSettingsMenuMessage)(New ShowSettingsMenuMessage())
        End Sub
#End Region

#Region "Messaging"

        ''' <summary>
        ''' Every handler is registered with this instance as the recipient.
        ''' </summary>
        Private Sub InitMessaging()
            MessengerInstance.Register(Of SelectedMeasurementChangedMessage)(Me, AddressOf OnSelectedMeasurementChanged)
            MessengerInstance.Register(Of SessionChangedMessage)(Me, AddressOf OnSessionChanged)
            MessengerInstance.Register(Of MeasurementAddedToSessionMessage)(Me, AddressOf OnMeasurementAddedToSessionMessage)
            MessengerInstance.Register(Of SessionTitleChangedMessage)(Me, Sub(message) OnSessionTitleChanged())
            MessengerInstance.Register(Of GetSessionElementCountMessage)(Me, AddressOf OnGetSessionElementCount)
            MessengerInstance.Register(Of MeasurementRemovedFromSessionMessage)(Me, AddressOf OnMeasurementRemovedFromSessionMessage)
            MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, AddressOf OnViewLanguageChangedMEssage)
            ' Both language handlers run. One rebuilds the delete button text from resources. The
            ' other raises PropertyChanged with an empty name, which tells bindings that every
            ' property may have changed, so the localized titles refresh.
            MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, Sub(msg) RaisePropertyChanged(""))
        End Sub

        Private Sub OnViewLanguageChangedMEssage(message As DisplayLanguageChangedMessage)
            OnUpdateDeleteMultipleMeasurementsLabel()
        End Sub

        ''' <summary>
        ''' Applies the selection from the message straight to the field instead of through the
        ''' setter. No new request message is sent back out, and a Nothing selection is accepted.
        ''' Session is also raised so that bindings depending on it re-read.
        ''' </summary>
        Private Sub OnSelectedMeasurementChanged(message As SelectedMeasurementChangedMessage)
            Log.Log(LogLevel.Trace, "Enter")
            If message.Content IsNot _selectedMeasurement Then
                _selectedMeasurement = message.Content
                RaisePropertyChanged(Nameof(SelectedMeasurement))
                RaisePropertyChanged(Nameof(SelectedMeasurementIndex))
                RaisePropertyChanged(NameOf(CanScrollInSession))
                RaisePropertyChanged(Nameof(Session))
            End If
        End Sub

        Private Sub OnMeasurementRemovedFromSessionMessage(message As MeasurementRemovedFromSessionMessage)
            ' Session is reassigned before the grid update so that titles and counts reflect the
            ' removal.
            Session = message.Session
            GridViewModel.RemoveMeasurement(message.Measurement)
        End Sub

        Private Sub OnSessionChanged(message As SessionChangedMessage)
            SessionChanged(message.Content)
        End Sub

        Private Sub SessionChanged(newSession As MeasurementSession)
            ' Captured before the swap. With no previous session it is Nothing, which VB string
            ' comparison treats like an empty string.
            Dim oldFileName As String = _session?.FileName
            Session = newSession
            GridViewModel.RebuildMeasurementList()
            ' Only a change of file runs TriggerAutoProfileAndRebuild after the list rebuild. A
            ' change within the same file just rebuilds the list.
            If oldFileName <> newSession.FileName Then
                GridViewModel.TriggerAutoProfileAndRebuild()
            End If
        End Sub

        Private Sub OnMeasurementAddedToSessionMessage(message As MeasurementAddedToSessionMessage)
            Session = message.Session
            GridViewModel.AddMeasurement(message.Measurement)
        End Sub

        Private Sub OnSessionTitleChanged()
            RaisePropertyChanged(Nameof(SessionTitle))
            RaisePropertyChanged(NameOf(JournalSessionTitle))
        End Sub

        ''' <summary>
        ''' Answers the count query through the message's callback, with 0 when there is no session.
        ''' </summary>
        Private Sub OnGetSessionElementCount(e As GetSessionElementCountMessage)
            Dim elementCount As Integer = 0
            If _session IsNot Nothing Then
                elementCount = _session.Measurements.Items.Count
            End If
            e.Execute(elementCount)
        End Sub

#End Region

        ''' <summary>
        ''' Base cleanup runs first, then disposal.
        ''' </summary>
        Public Overrides Sub Cleanup()
            MyBase.Cleanup()
            Dispose()
        End Sub

#Region "IDisposable Support"

        ''' <summary>
        ''' Disposes the exporter factory only on the first disposal with disposing set. The flag is
        ''' set either way, and the base call always runs.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If Not _isDisposed Then
                If disposing Then
                    _sessionExporterFactory.Dispose()
                End If
            End If
            _isDisposed = True

            MyBase.Dispose(disposing)
        End Sub

#End Region

    End Class
End Namespace
