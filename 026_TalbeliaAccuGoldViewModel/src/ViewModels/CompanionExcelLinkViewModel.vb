' Links a companion view to a cell in a running Excel workbook and pushes measurements into
' consecutive rows below that cell. The link is stored as a book and sheet pair, a column and a
' row, and the export profile. It is set in one of three ways: from the user's current Excel
' selection, automatically from the first sheet with a recognised data name, or cleared after an
' export error. Each export writes at the link cell and then moves the row down by the number of
' measurements written. Auto push subscribes to the messenger's finished-measurement messages and
' unsubscribes whenever it is turned off, the view unloads or an error occurs.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.ExcelWrapper
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Common
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Session
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Session
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.AccuGold.ViewModel.ViewModels
Imports Talbelia.Devices.CommonTypes.Profiles

Namespace ViewModels

    Public Class CompanionExcelLinkViewModel
        Inherits ViewModelBase
        Implements IDisposable

        ''' <summary>
        ''' Holds an automatic link target: Item1 is the (workbook, worksheet) pair, Item2 is the
        ''' (column letters, row number) cell, and the export profile is kept alongside them.
        ''' </summary>
        Private Class ExcelCoordinate
            Inherits Tuple(Of Tuple(Of IAmAWorkbook, IAmAWorksheet), Tuple(Of String, Long))

            Public ReadOnly Property BookAndSheet As Tuple(Of IAmAWorkbook, IAmAWorksheet)
                Get
                    Return Item1
                End Get
            End Property

            Public ReadOnly Property Cell As Tuple(Of String, Long)
                Get
                    Return Item2
                End Get
            End Property

            Public ReadOnly Property ExportFormat As ViewingProfile

            Public Sub New(bookSheet As Tuple(Of IAmAWorkbook, IAmAWorksheet), cell As Tuple(Of String, Long), exportFormat As ViewingProfile)
                MyBase.New(bookSheet, cell)
                _ExportFormat = exportFormat
            End Sub
        End Class

        ''' <summary>
        ''' One logger shared by every instance, used for auto-link failures and export errors.
        ''' </summary>
        Private Shared ReadOnly Log As New Logger("Talbelia.AccuGold.ViewModel.RuntimeViewModelsCompanion.CompanionExcelLinkViewModel")

        ''' <summary>
        ''' Sheet names that switch the export to the AccuGold general profile. Names are compared
        ''' after ToUpperInvariant, so entries must stay upper case, and every entry also appears in
        ''' the auto-link list.
        ''' </summary>
        Private Shared ReadOnly _agFormatSheetNames As New List(Of String)({"AG-DATA", "AG DATA"})
        ''' <summary>
        ''' Sheet names accepted for automatic linking, upper case. Within one workbook the sheet
        ''' order decides which match is used, not the order of this list.
        ''' </summary>
        Private Shared ReadOnly _automaticLinkSheetNames As New List(Of String)({"XI-DATA", "DATA", "AG-DATA", "AG DATA"})

        Private ReadOnly _runtimeSettings As IHoldRuntimeSettings
        Private ReadOnly _excel As IWrapExcel
        ''' <summary>
        ''' Backing list for AvailableWorkbooks. It is replaced only when a rescan finds a different
        ''' set or order of workbooks, so the view is not notified on every rescan.
        ''' </summary>
        Private ReadOnly _availableWorkbooksInternally As ObservableCollectionAddRange(Of IAmAWorkbook) = New ObservableCollectionAddRange(Of IAmAWorkbook)

        Private ReadOnly _emptyRowFinder As IFindEmptyRowsInAWorksheet
        Private ReadOnly _exporterWithoutHeaders As IExportASessionToExcel
        Private ReadOnly _exporterWithHeaders As IExportASessionToExcel

        Private ReadOnly _profileMenuViewModel As ProfileMenuViewModel

        ''' <summary>
        ''' Linked book and sheet. Nothing means no link, and ClearLink sets it back to Nothing.
        ''' </summary>
        Private _currentBookAndSheet As Tuple(Of IAmAWorkbook, IAmAWorksheet)

        ''' <summary>
        ''' Column letters and 1-based row of the next write. An empty column or a row of 0 or less
        ''' marks the link as invalid, which disables all push commands.
        ''' </summary>
        Private _currentActiveCellColumn As String
        Private _currentActiveCellRow As Long

        ''' <summary>
        ''' AccuGold general profile built once in InitExportFormats and used for sheets named in
        ''' _agFormatSheetNames.
        ''' </summary>
        Private _accuGoldExportFormat As ViewingProfile

        ''' <summary>
        ''' Backing field for AutoPushIsActive. ToggleAutoPush reads its old value before the setter
        ''' updates it.
        ''' </summary>
        Private _autoPushIsActive As Boolean

        Private _isDisposed As Boolean

#Region "Commands"
        Public ReadOnly Property SetActiveExcelLinkCommand As RelayCommand

        Public ReadOnly Property PushCurrentMeasurementToExcelCommand As RelayCommand

        Public ReadOnly Property PushAllMeasurementsToExcelCommand As RelayCommand

        Public ReadOnly Property AutoPushNewMeasurementsToExcelCommand As RelayCommand(Of Boolean)

        Public ReadOnly Property CompanionExcelLinkViewLoadedCommand As RelayCommand

        Public ReadOnly Property CompanionExcelLinkViewUnloadedCommand As RelayCommand

        Public ReadOnly Property ExportFormatHeaderCommand As RelayCommand

#End Region

        ''' <summary>
        ''' Read-only view over the internal list, so callers see rescans but cannot change the
        ''' list.
        ''' </summary>
        Public ReadOnly Property AvailableWorkbooks As ReadOnlyObservableCollection(Of IAmAWorkbook) = New ReadOnlyObservableCollection(Of IAmAWorkbook)(_availableWorkbooksInternally)

        ''' <summary>
        ''' Text form of the link cell, for example column "B" and row 12 give "B12". Returns an
        ''' empty string while the link is invalid.
        ''' </summary>
        Public ReadOnly Property CurrentActiveCell As String
            Get
                If CurrentActiveCellIsValid Then
                    Return String.Format(CultureInfo.InvariantCulture, "{0}{1}", _currentActiveCellColumn, _currentActiveCellRow)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property CurrentWorkbook As String
            Get
                ' Null-conditional access returns Nothing when there is no link, and the property
                ' then shows an empty string.
                Dim result = _currentBookAndSheet?.Item1?.Name
                Return IIf(result IsNot Nothing, result, "")
            End Get
        End Property

        Public ReadOnly Property CurrentWorksheet As String
            Get
                Dim result = _currentBookAndSheet?.Item2?.Name
                Return IIf(result IsNot Nothing, result, "")
            End Get
        End Property

        Public ReadOnly Property CurrentActiveCellIsValid As Boolean
            Get
                ' A row of 0 comes from ClearLink or from a selection with no digits, and an empty
                ' column comes from ClearLink.
                Return _currentActiveCellRow > 0 AndAlso Not String.IsNullOrEmpty(_currentActiveCellColumn)
            End Get
        End Property

        ''' <summary>
        ''' Export profile held on the profile menu's pair, so changing it here also changes the
        ''' profile menu's selection, and the reverse.
        ''' </summary>
        Public Property SelectedExportFormat As ViewingProfile
            Get
                Return _profileMenuViewModel.Pair.Profile
            End Get
            Set(value As ViewingProfile)
                ' Reference comparison: assigning the same profile instance again raises no change
                ' notification.
                If value IsNot _profileMenuViewModel.Pair.Profile Then
                    _profileMenuViewModel.Pair.Profile = value
                    RaisePropertyChanged()
                End If
            End Set
        End Property

        Public Property AutoPushIsActive As Boolean
            Get
                Return _autoPushIsActive
            End Get
            Set(value As Boolean)
                ' ToggleAutoPush runs before the field is updated, so it can compare the new value
                ' with the old one and avoid registering twice.
                ToggleAutoPush(value)
                _autoPushIsActive = value
                RaisePropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' Registers the new-measurement handler only on a false-to-true change. Disabling always
        ''' unregisters, which is harmless when nothing is registered.
        ''' </summary>
        Private Sub ToggleAutoPush(enable As Boolean)
            If enable AndAlso Not _autoPushIsActive Then
                MessengerInstance.Register(Of NewMeasurementFinishedMessage)(Me, AddressOf NewMeasurementReceived)
            ElseIf Not enable Then
                MessengerInstance.Unregister(Of NewMeasurementFinishedMessage)(Me, AddressOf NewMeasurementReceived)
            End If
        End Sub

        ''' <summary>
        ''' Production constructor: uses the default messenger and an Excel wrapper that attaches to
        ''' a running Excel instance.
        ''' </summary>
        Public Sub New(profileMenuViewModel As ProfileMenuViewModel)
            Me.New(Messenger.Default, New Excel(New RunningExcelInstanceFactory), profileMenuViewModel)
        End Sub

        ''' <summary>
        ''' Both exporters share the same Excel wrapper and messenger as the view model, so all of
        ''' them work against one Excel instance.
        ''' </summary>
        Private Sub New(messenger As IMessenger, excel As IWrapExcel, profileMenuViewModel As ProfileMenuViewModel)
            Me.New(messenger, RuntimeSettings.Default, excel,
                   New SessionExporterWithoutHeader(New ExcelExporter(excel), True, messenger),
                   New SessionExporterWithHeader(New ExcelExporter(excel), True, messenger),
                   New EmptyRowInWorksheetFinder(),
                   profileMenuViewModel)
        End Sub

        ''' <summary>
        ''' Fully injectable constructor. Commands are created before the AccuGold profile is built,
        ''' and nothing reads the profile until a link is made.
        ''' </summary>
        Public Sub New(messenger As IMessenger, runtimeSettings As IHoldRuntimeSettings, Excel As IWrapExcel, exporterWithoutHeaders As IExportASessionToExcel,
                       exporterWithHeaders As IExportASessionToExcel, emptyRowFinder As IFindEmptyRowsInAWorksheet,
                       profileMenuViewModel As ProfileMenuViewModel)
            MyBase.New(messenger)
            _runtimeSettings = runtimeSettings
            _exporterWithoutHeaders = exporterWithoutHeaders
            _exporterWithHeaders = exporterWithHeaders
            _excel = Excel
            _emptyRowFinder = emptyRowFinder
            _profileMenuViewModel = profileMenuViewModel
            InitCommands()
            InitExportFormats()
        End Sub

        ''' <summary>
        ''' Tracking commands are created with the class and command name. The view load and unload
        ''' commands are plain RelayCommands, with no CanExecute check and no tracking.
        ''' </summary>
        Private Sub InitCommands()
            _SetActiveExcelLinkCommand = New TrackingRelayCommand(AddressOf OnSetActiveExcelLinkCommand,
                                                                 AddressOf CanExecuteSetActiveExcelLinkCommand, "CompanionExcelLinkViewModel", "SetActiveExcelLinkCommand")
            _PushCurrentMeasurementToExcelCommand = New TrackingRelayCommand(AddressOf OnPushCurrentMeasurementToExcelCommand,
                                                                 AddressOf CanExecutePushCurrentMeasurementToExcelCommand, "CompanionExcelLinkViewModel", "PushCurrentMeasurementToExcelCommand")
            _PushAllMeasurementsToExcelCommand = New TrackingRelayCommand(AddressOf OnPushAllMeasurementsToExcelCommand,
                                                                 AddressOf CanExecutePushAllMeasurementsToExcelCommand, "CompanionExcelLinkViewModel", "PushAllMeasurementsToExcelCommand")
            _AutoPushNewMeasurementsToExcelCommand = New TrackingRelayCommand(Of Boolean)(AddressOf OnAutoPushNewMeasurementsToExcelCommand,
                                                                 AddressOf CanExecuteAutoPushNewMeasurementsToExcelCommand, "CompanionExcelLinkViewModel", "AutoPushNewMeasurementsToExcelCommand")
            _CompanionExcelLinkViewLoadedCommand = New RelayCommand(AddressOf OnCompanionExcelLinkViewLoadedCommand)
            _CompanionExcelLinkViewUnloadedCommand = New RelayCommand(AddressOf OnCompanionExcelLinkViewUnloadedCommand)
            _ExportFormatHeaderCommand = New TrackingRelayCommand(AddressOf OnExportFormatHeaderCommand, AddressOf CanExecuteExportFormatHeaderCommand,
                                                                  "CompanionExcelLinkViewModel", "ExportFormatHeaderCommand")
        End Sub

        ''' <summary>
        ''' On view load, refreshes the workbook list and auto-links if needed, then restores the
        ''' stored auto push state. Any failure is only logged, so loading the view never throws.
        ''' </summary>
        Private Sub OnCompanionExcelLinkViewLoadedCommand()
            Try
                RescanWorkbooksAndSetAutoLinkIfNotAlreadySet()
                AutoPushIsActive = _runtimeSettings.Load(NameOf(AutoPushIsActive))
            Catch ex As Exception
                Log.Error("Scan on loaded for auto link failed.", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Saves the auto push state before turning it off. This unregisters the message handler
        ''' while the view is hidden, and the next load restores the saved state.
        ''' </summary>
        Private Sub OnCompanionExcelLinkViewUnloadedCommand()
            _runtimeSettings.Store(NameOf(AutoPushIsActive), AutoPushIsActive)
            AutoPushIsActive = False
        End Sub

        ''' <summary>
        ''' Keeps an existing link while its book and sheet are still open. Otherwise it looks for
        ''' an automatic target, or clears the link if none is found.
        ''' </summary>
        Private Sub RescanWorkbooksAndSetAutoLinkIfNotAlreadySet()
            RescanAvailableExcelWorkbooks()
            If NoBookAndSheetIsSetYet() OrElse Not CurrentBookAndSheetAreStillOpen() Then
                Dim autoLink = GetCurrentAutoLinkCoordinates()
                SetOrClearLink(autoLink)
            End If
        End Sub

        ''' <summary>
        ''' A Nothing coordinate means no sheet qualified, so the link is cleared, which also turns
        ''' auto push off.
        ''' </summary>
        Private Sub SetOrClearLink(c As ExcelCoordinate)
            If c IsNot Nothing Then
                SetLink(c)
                Return
            End If
            ClearLink()
        End Sub

        Private Sub SetLink(c As ExcelCoordinate)
            SetLink(c.BookAndSheet, c.Cell, c.ExportFormat)
        End Sub

        Private Function GetCurrentAutoLinkCoordinates() As ExcelCoordinate
            RescanAvailableExcelWorkbooks()
            Return GetAutoLinkCoordinates()
        End Function

        Private Function NoBookAndSheetIsSetYet() As Boolean
            Return _currentBookAndSheet Is Nothing
        End Function

        ''' <summary>
        ''' True only when the linked workbook is among the freshly scanned workbooks and still
        ''' contains the linked worksheet, using the wrappers' Contains equality. A deleted or
        ''' renamed-away sheet, or a closed book, gives False.
        ''' </summary>
        Private Function CurrentBookAndSheetAreStillOpen() As Boolean
            Dim result As Boolean
            If AnyElementIsNothing(_currentBookAndSheet) Then
                result = False
            ElseIf _availableWorkbooksInternally.Contains(_currentBookAndSheet.Item1) Then
                Dim bookIndex = _availableWorkbooksInternally.IndexOf(_currentBookAndSheet.Item1)
                Dim bookContainsSheet = _availableWorkbooksInternally(bookIndex).Worksheets.Contains(_currentBookAndSheet.Item2)
                result = bookContainsSheet
            Else
                result = False
            End If
            Return result
        End Function

        Private Shared Function AnyElementIsNothing(currentBookAndSheet As Tuple(Of IAmAWorkbook, IAmAWorksheet)) As Boolean
            Return currentBookAndSheet Is Nothing OrElse currentBookAndSheet.Item1 Is Nothing OrElse currentBookAndSheet.Item2 Is Nothing
        End Function

        ''' <summary>
        ''' Clearing keeps the current export profile but sets the cell to ("", 0). This makes
        ''' CurrentActiveCellIsValid false, and turning auto push off stops automatic exports.
        ''' </summary>
        Private Sub ClearLink()
            SetLink(Nothing, New Tuple(Of String, Long)("", 0), SelectedExportFormat)
            AutoPushIsActive = False
        End Sub

        ''' <summary>
        ''' Attaches to the current or default Excel instance, then replaces the cached list only if
        ''' the workbooks differ in count or in order.
        ''' </summary>
        Private Sub RescanAvailableExcelWorkbooks()
            _excel.UseCurrentOrDefaultExcelInstance()
            Dim workbooks As IReadOnlyCollection(Of IAmAWorkbook) = _excel.GetAllWorkbooks()
            If Not ItemsAreEqual(_availableWorkbooksInternally, workbooks) Then
                _availableWorkbooksInternally.ClearAndAdd(workbooks)
            End If
        End Sub

        ''' <summary>
        ''' Walks workbooks in list order and their sheets in order, returning the first sheet whose
        ''' upper-cased name is an auto-link name and whose first empty row could be found. For
        ''' example, a sheet "ag data" matches "AG DATA" and gets the AccuGold profile, while "Data"
        ''' keeps the selected profile.
        ''' </summary>
        Private Function GetAutoLinkCoordinates() As ExcelCoordinate
            For Each book As IAmAWorkbook In _availableWorkbooksInternally
                For Each Sheet As IAmAWorksheet In book.Worksheets
                    Dim nameBig = Sheet.Name.ToUpperInvariant
                    If _automaticLinkSheetNames.Contains(nameBig) Then
                        Dim exportFormat = DetermineExportFormat(nameBig)
                        Dim result = GetCoordinates(book, Sheet, exportFormat)
                        If result IsNot Nothing Then
                            Return result
                        End If
                    End If
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds a target at column A of the first empty row. If the empty-row finder throws its
        ''' own exception, the target is logged at INFO and Nothing is returned, so the caller moves
        ''' on to the next sheet.
        ''' </summary>
        Private Function GetCoordinates(book As IAmAWorkbook, sheet As IAmAWorksheet, exportFormat As ViewingProfile) As ExcelCoordinate
            Dim result As ExcelCoordinate = Nothing
            Try
                Dim bookSheet = New Tuple(Of IAmAWorkbook, IAmAWorksheet)(book, sheet)
                Dim cell = New Tuple(Of String, Long)("A", GetNextEmptyLineNumber(sheet))
                result = New ExcelCoordinate(bookSheet, cell, exportFormat)
            Catch ex As EmptyRowFinderException
                Log.Log(LogLevel.INFO, ex, "Could not auto link to '{0}' in '{1}': {2}", sheet.Name, book.Name, ex.Message)
            End Try
            Return result
        End Function

        Private Function GetNextEmptyLineNumber(sheet As IAmAWorksheet) As Long
            Return _emptyRowFinder.GetFirstEmptyRowNumber(sheet)
        End Function

        ''' <summary>
        ''' Sheets named in the AG list get the AccuGold general profile, and all other auto-link
        ''' sheets keep the profile currently selected.
        ''' </summary>
        Private Function DetermineExportFormat(sheetNameInvariant As String) As ViewingProfile
            Dim result As ViewingProfile = SelectedExportFormat
            If _agFormatSheetNames.Contains(sheetNameInvariant) Then
                result = _accuGoldExportFormat
            End If
            Return result
        End Function

        ''' <summary>
        ''' Order-sensitive comparison: the same workbooks in a different order count as a change
        ''' and trigger ClearAndAdd.
        ''' </summary>
        Private Shared Function ItemsAreEqual(oldItems As ObservableCollectionAddRange(Of IAmAWorkbook), newItems As IReadOnlyCollection(Of IAmAWorkbook)) As Boolean
            If oldItems.Count <> newItems.Count Then
                Return False
            End If
            For i = 0 To oldItems.Count - 1
                If Not oldItems(i).Equals(newItems.ElementAtOrDefault(i)) Then
                    Return False
                End If
            Next
            Return True
        End Function

        Private Sub InitExportFormats()
            _accuGoldExportFormat = ProfileDefinitionGenerator.CreateAccuGoldGeneralProfile()
        End Sub

        ''' <summary>
        ''' Linking is offered only when the Excel wrapper reports Excel as installed.
        ''' </summary>
        Private Function CanExecuteSetActiveExcelLinkCommand() As Boolean
            Return _excel.GetExcelIsInstalled()
        End Function

        ''' <summary>
        ''' Links to whatever book, sheet and cell the user has selected in Excel. A missing book or
        ''' sheet clears the link. Any exception disables auto push and shows an error toast.
        ''' </summary>
        Private Sub OnSetActiveExcelLinkCommand()
            Try
                Dim currentBookAndSheet = GetCurrentBookAndSheet()
                If BookOrSheetIsNothing(currentBookAndSheet) Then
                    ClearLink()
                    Return
                End If
                Dim cell = GetCurrentActiveCell()
                ' Rescans so the cached workbook list contains the newly linked book, which
                ' CurrentBookAndSheetAreStillOpen checks on the next view load.
                RescanAvailableExcelWorkbooks()
                SetLink(currentBookAndSheet, cell, SelectedExportFormat)
            Catch ex As Exception
                HandleException(ex, "Could not set Excel Link", My.Resources.ViewModelResources.ExcelLinkErrorMesssageBody)
            End Try
        End Sub

        Private Shared Function BookOrSheetIsNothing(currentBookAndSheet As Tuple(Of IAmAWorkbook, IAmAWorksheet)) As Boolean
            Return currentBookAndSheet.Item1 Is Nothing OrElse currentBookAndSheet.Item2 Is Nothing
        End Function

        ''' <summary>
        ''' Reads the active book and sheet, then calls ReleaseExcel on the wrapper straight away.
        ''' </summary>
        Private Function GetCurrentBookAndSheet() As Tuple(Of IAmAWorkbook, IAmAWorksheet)
            _excel.UseCurrentOrDefaultExcelInstance()
            Dim result = _excel.GetActiveBookAndSheet()
            _excel.ReleaseExcel()
            Return result
        End Function

        ''' <summary>
        ''' Single place where link state changes. It writes all fields and the shared profile, then
        ''' raises change notifications for every derived display property.
        ''' </summary>
        Private Sub SetLink(currentBookAndSheet As Tuple(Of IAmAWorkbook, IAmAWorksheet), cell As Tuple(Of String, Long), exportFormat As ViewingProfile)
            _currentBookAndSheet = currentBookAndSheet
            _currentActiveCellColumn = cell.Item1
            _currentActiveCellRow = cell.Item2
            SelectedExportFormat = exportFormat
            RaisePropertyChanged(NameOf(CurrentActiveCell))
            RaisePropertyChanged(NameOf(CurrentWorkbook))
            RaisePropertyChanged(NameOf(CurrentWorksheet))
            RaisePropertyChanged(NameOf(CurrentActiveCellIsValid))
        End Sub

        ''' <summary>
        ''' Splits the selected address into column letters and row. For example, "$C$7:$D$9" is
        ''' cleaned to "C7", giving ("C", 7). An address with no digits gives row 0, which leaves
        ''' the link invalid.
        ''' </summary>
        Private Function GetCurrentActiveCell() As Tuple(Of String, Long)
            Dim currentCell = CleanUpRangeString(_excel.GetCurrentSelectedCell())
            Dim rowNumberString = Regex.Match(currentCell, "\d+")
            Dim columnCharacters = Regex.Match(currentCell, "\D+").Value
            Dim rowNumber = GetRowNumber(rowNumberString.Value)
            Return New Tuple(Of String, Long)(columnCharacters, rowNumber)
        End Function

        ''' <summary>
        ''' IsNumeric guards the parse, so an empty match gives 0 instead of throwing.
        ''' </summary>
        Private Shared Function GetRowNumber(row As String) As Long
            If IsNumeric(row) Then
                Return Long.Parse(row, CultureInfo.InvariantCulture)
            End If
            Return 0
        End Function

        ''' <summary>
        ''' All push and header commands depend only on the cell being valid, not on Excel being
        ''' installed.
        ''' </summary>
        Private Function CanExecutePushCurrentMeasurementToExcelCommand() As Boolean
            Return CurrentActiveCellIsValid
        End Function

        Private Function CanExecutePushAllMeasurementsToExcelCommand() As Boolean
            Return CurrentActiveCellIsValid
        End Function

        Private Function CanExecuteAutoPushNewMeasurementsToExcelCommand(isChecked As Boolean) As Boolean
            Return CurrentActiveCellIsValid
        End Function

        Private Function CanExecuteExportFormatHeaderCommand() As Boolean
            Return CurrentActiveCellIsValid
        End Function

        ''' <summary>
        ''' Writes the header layout with an empty measurement list. The export itself then advances
        ''' 0 rows, and this handler moves the cursor 2 rows, for example from row 5 to row 7.
        ''' </summary>
        Private Async Sub OnExportFormatHeaderCommand()
            Await ExportToExcel(Array.Empty(Of SingleMeasurement)(), _exporterWithHeaders)
            SwitchToNextRow(2)
        End Sub

        ''' <summary>
        ''' Pushes only the selected measurement, and only when a current measurement exists and its
        ''' session has at least one measurement.
        ''' </summary>
        Private Async Sub OnPushCurrentMeasurementToExcelCommand()
            Dim sessionAndMeasurement = GetCurrentSessionAndMeasurement()
            Dim currentMeasurement = sessionAndMeasurement.Item2
            Dim currentSession = sessionAndMeasurement.Item1
            If currentMeasurement IsNot Nothing AndAlso currentSession.Measurements.Items.Count > 0 Then
                Await PushMeasurementToExcel(currentMeasurement)
            End If
        End Sub

        ''' <summary>
        ''' Pushes every measurement of the current session in one export, starting at the link
        ''' cell.
        ''' </summary>
        Private Async Sub OnPushAllMeasurementsToExcelCommand()
            Dim currentSession = GetCurrentSessionAndMeasurement().Item1
            If currentSession IsNot Nothing Then
                Await PushMeasurementsToExcel(currentSession.Measurements.Items)
            End If
        End Sub

        Private Sub OnAutoPushNewMeasurementsToExcelCommand(isChecked As Boolean)
            AutoPushIsActive = isChecked
        End Sub

        ''' <summary>
        ''' Called only while auto push is registered. It also checks the link, because the link can
        ''' be cleared while auto push is still registered.
        ''' </summary>
        Private Async Sub NewMeasurementReceived(msg As NewMeasurementFinishedMessage)
            If msg.Content IsNot Nothing AndAlso CurrentActiveCellIsValid Then
                Await PushMeasurementToExcel(msg.Content)
            End If
        End Sub

        Private Async Function PushMeasurementToExcel(measurement As SingleMeasurement) As Task
            Await PushMeasurementsToExcel(New SingleMeasurement() {measurement})
        End Function

        ''' <summary>
        ''' An empty collection skips the export entirely, so the row does not move.
        ''' </summary>
        Private Async Function PushMeasurementsToExcel(measurements As ICollection(Of SingleMeasurement)) As Task
            If measurements.Count > 0 Then
                Await ExportToExcel(measurements, _exporterWithoutHeaders)
            End If
        End Function

        ''' <summary>
        ''' Exports starting at the link cell using the selected profile, then advances the row by
        ''' the number of measurements. For example, 3 measurements starting at row 10 leave the
        ''' link at row 13. The row does not advance on failure, because each failure path goes to a
        ''' catch branch.
        ''' </summary>
        Private Async Function ExportToExcel(measurements As ICollection(Of SingleMeasurement), exporter As IExportASessionToExcel) As Task
            Try
                Await exporter.ExportSessionToExcelAsync(measurements, SelectedExportFormat, GetStartCell(), True)
                SwitchToNextRow(measurements.Count)
            Catch ex As TargetWorksheetNotAvailableException
                HandleWorksheetNoLongerAvailableError(ex)
            Catch ex As TargetWorksheetIsProtectedException
                HandleWorksheetIsProtectedError(ex)
            Catch ex As Exception
                HandleCommonExportError(ex)
            End Try
        End Function

        ''' <summary>
        ''' A missing target sheet clears the link, which also stops auto push, and shows a toast
        ''' the user must confirm.
        ''' </summary>
        Private Sub HandleWorksheetNoLongerAvailableError(ex As TargetWorksheetNotAvailableException)
            Log.Warn("Tried to export to closed/deleted worksheet.", ex)
            ClearLink()
            Dim toast As ToastFail = New ToastFail(My.Resources.ViewModelResources.ExcelExportWorksheetNotAvailableMessageBody,
                                        ToastClosingMode.WithUserConfirmation())
            MessengerInstance.Send(New ShowToastMessage(toast))
        End Sub

        ''' <summary>
        ''' A protected sheet is handled like a missing sheet: the link is cleared and the user must
        ''' confirm the toast.
        ''' </summary>
        Private Sub HandleWorksheetIsProtectedError(ex As TargetWorksheetIsProtectedException)
            Log.Warn("Tried to export to protected worksheet.", ex)
            ClearLink()
            Dim toast = New ToastFail(My.Resources.ViewModelResources.ExcelExportWorksheetProtectedMessageBody,
                ToastClosingMode.WithUserConfirmation())
            MessengerInstance.Send(New ShowToastMessage(toast))
        End Sub

        Private Sub HandleCommonExportError(ex As Exception)
            Const errorTextForLog = "Error occurred during companion mode export."
            Dim standardErrorMessageForToast = My.Resources.ViewModelResources.Toast_ExcelExportFailed_Message
            HandleException(ex, errorTextForLog, standardErrorMessageForToast)
        End Sub

        ''' <summary>
        ''' Any other failure turns auto push off, so repeated new measurements cannot keep failing,
        ''' then logs the error and shows the resource text followed by the exception message.
        ''' </summary>
        Private Sub HandleException(ex As Exception, errorTextForLog As String, standardErrorMessageForToast As String)
            AutoPushIsActive = False
            Log.Error(errorTextForLog, ex)
            Dim errorMessage = AdjustErrorMessageForKnownExceptions(ex, standardErrorMessageForToast & ex.Message)
            Dim toast = New ToastFail(errorMessage, ToastClosingMode.WithUserConfirmation())
            MessengerInstance.Send(New ShowToastMessage(toast))
        End Sub

        ''' <summary>
        ''' A COMException with the one error code checked here replaces the whole message with the
        ''' ExcelLinkCloseExcelDialogsMessage resource text. Any other exception keeps the combined
        ''' message.
        ''' </summary>
        Private Shared Function AdjustErrorMessageForKnownExceptions(ex As Exception, standardErrorMessageForToast As String) As String
            Dim resultErrorMessage = standardErrorMessageForToast
            Dim comEx = TryCast(ex, COMException)
            If comEx IsNot Nothing AndAlso comEx.ErrorCode = -2146777998 Then
                resultErrorMessage = My.Resources.ViewModelResources.ExcelLinkCloseExcelDialogsMessage
            End If
            Return resultErrorMessage
        End Function

        ''' <summary>
        ''' Converts the column letters into the form CellAddress takes and pairs the address with
        ''' the linked worksheet. This requires a link with a sheet, which the CanExecute checks
        ''' ensure through a valid cell.
        ''' </summary>
        Private Function GetStartCell() As CellAddressComplete
            Dim startCell As CellAddress = New CellAddress(ExcelAddressTranslator.Translate(_currentActiveCellColumn), _currentActiveCellRow)
            Return New CellAddressComplete(_currentBookAndSheet.Item2, startCell)
        End Function

        ''' <summary>
        ''' Only CurrentActiveCell is notified, because the change in row cannot alter validity for
        ''' the positive offsets used here.
        ''' </summary>
        Private Sub SwitchToNextRow(offset As Integer)
            _currentActiveCellRow += offset
            RaisePropertyChanged(NameOf(CurrentActiveCell))
        End Sub

        ''' <summary>
        ''' Asks whoever handles AnnounceCurrentSessionAndMeasurementMessage to report back through
        ''' the callback. The locals are read right after Send, so the result is only filled if a
        ''' handler calls back during Send. If no one answers, both values are Nothing.
        ''' </summary>
        Private Function GetCurrentSessionAndMeasurement() As Tuple(Of MeasurementSession, SingleMeasurement)
            Dim currentSession As MeasurementSession = Nothing
            Dim currentMeasurement As SingleMeasurement = Nothing
            MessengerInstance.Send(New AnnounceCurrentSessionAndMeasurementMessage(Sub(s, m)
                                                                                       currentSession = s
                                                                                       currentMeasurement = m
                                                                                   End Sub))
            Return New Tuple(Of MeasurementSession, SingleMeasurement)(currentSession, currentMeasurement)
        End Function

        ''' <summary>
        ''' Keeps only the first cell of a range and removes absolute-reference dollar signs. For
        ''' example, "$A$1:$B$2" becomes "A1", and Nothing becomes "".
        ''' </summary>
        Private Shared Function CleanUpRangeString(cell As String) As String
            If cell Is Nothing Then cell = ""
            cell = cell?.Split(":"c)(0)
            Return cell?.Replace("$", "")
        End Function

        ''' <summary>
        ''' Turns auto push off before disposing the Excel wrapper, so no message handler can use
        ''' the wrapper afterwards.
        ''' </summary>
        Public Overrides Sub Cleanup()
            AutoPushIsActive = False
            _excel.Dispose()
            MyBase.Cleanup()
        End Sub

        ''' <summary>
        ''' Standard dispose pattern. The _isDisposed flag makes repeated calls do nothing, and the
        ''' managed Cleanup and list disposal run only when disposing is True.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If _isDisposed Then Return
            If disposing Then
                Cleanup()
                _availableWorkbooksInternally.Dispose()
            End If
            _isDisposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class
End Namespace
