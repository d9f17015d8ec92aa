' Shows a session's measurements in a grid whose columns come from the selected viewing profile,
' and keeps the rows, the selected measurement and the visible columns in step with the profile
' menu and the messenger. The constructor builds one header per available column, shows those in
' the auto profile, registers for unit-position and selection messages, and subscribes to profile
' and preferred-item changes. While the grid is inactive, measurement and profile changes only set
' a dirty flag. The next OnListViewIsVisible then reloads measurements through
' GetSessionMeasurements, readjusts the auto profile and rebuilds the columns. Column edit
' commands build a new triple list and reset the selected custom profile with it; they never edit
' headers directly. Dispose removes the two event subscriptions taken in the constructor.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows.Controls
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Threading
Imports Obdedex.LogWrapper
Imports Obdedex.LogWrapper.Base
Imports Obdedex.LogWrapper.Extensions
Imports Obdedex.MeasurementFramework.Common
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Session
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.Devices.CommonTypes.Profiles
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ViewModels.Session
    Public Class GridViewModel
        Inherits GalaSoft.MvvmLight.ViewModelBase
        Implements IDisposable

        ''' <summary>
        ''' One logger is shared by all instances; most entry points log their hash code at debug
        ''' level so separate grid instances can be told apart.
        ''' </summary>
        Shared ReadOnly Log As New Obdedex.LogWrapper.Logger(GetType(GridViewModel).FullName)

        ''' <summary>
        ''' Set by the owner and invoked by RebuildMeasurementList to fetch the whole session; while
        ''' it is Nothing, a rebuild leaves the current collection in place.
        ''' </summary>
        Public Property GetSessionMeasurements As Func(Of IEnumerable(Of SingleMeasurement))
        ''' <summary>
        ''' Invoked by SyncSelectionFromViewAndScrollSelectedMeasurementIntoView when nothing is
        ''' selected, without a null check, so it must be set before that method runs with an empty
        ''' selection.
        ''' </summary>
        Public Property GetSelectedMeasurement As Func(Of SingleMeasurement)

        Private ReadOnly _profileMenuViewModel As ProfileMenuViewModel
        Public ReadOnly Property ProfileMenuViewModel As ProfileMenuViewModel
            Get
                Return _profileMenuViewModel
            End Get
        End Property

        ''' <summary>
        ''' Column building, edit permission and every column command read this profile, so it
        ''' decides which columns exist and whether they can be edited.
        ''' </summary>
        Public ReadOnly Property SelectedProfile() As ViewingProfile
            Get
                Return ProfileMenuViewModel.Pair.Profile
            End Get
        End Property

        ''' <summary>
        ''' The three commands below and the three column commands are assigned in InitCommands,
        ''' which the constructor calls, so views bound after construction never see Nothing.
        ''' </summary>
        Private _onListViewIsVisibleCommand As RelayCommand
        Public ReadOnly Property OnListViewIsVisibleCommand As RelayCommand
            Get
                Return _onListViewIsVisibleCommand
            End Get
        End Property

        Private _onListViewLoadedCommand As RelayCommand
        Public ReadOnly Property OnListViewLoadedCommand As RelayCommand
            Get
                Return _onListViewLoadedCommand
            End Get
        End Property

        Private _resetColumnsCommand As RelayCommand
        Public ReadOnly Property ResetColumnsCommand As RelayCommand
            Get
                Return _resetColumnsCommand
            End Get
        End Property

        Private ReadOnly _gridInteractions As GridInteractions
        Public ReadOnly Property GridInteractions As GridInteractions
            Get
                Return _gridInteractions
            End Get
        End Property

        Private ReadOnly _clipboardCopyViewModel As ClipboardCopyViewModel
        Public ReadOnly Property ClipboardCopyViewModel As ClipboardCopyViewModel
            Get
                Return _clipboardCopyViewModel
            End Get
        End Property

        ''' <summary>
        ''' Reshapes the auto profile to the sensors found in the current measurements;
        ''' AdjustAutoProfile is its only caller here.
        ''' </summary>
        Private ReadOnly _autoProfileAdjuster As AutomaticProfileAdjuster
        ''' <summary>
        ''' Raises PreferredItemTypesChanged, which re-adjusts the auto profile when that profile is
        ''' selected.
        ''' </summary>
        Private ReadOnly _preferredItemTypesInjector As PreferredItemTypesInjector

        ''' <summary>
        ''' True puts the unit in the column header instead of beside each value; the copy
        ''' converters and GridInteractions receive the negated value.
        ''' </summary>
        Private _isUnitVisibleInHeader As Boolean
        Public Property IsUnitVisibleInHeader As Boolean
            Get
                Return _isUnitVisibleInHeader
            End Get
            Set(value As Boolean)
                _isUnitVisibleInHeader = value
                RaisePropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' Compares exact runtime types, so only a CustomProfile itself counts as editable and a
        ''' subclass would not.
        ''' </summary>
        Public ReadOnly Property CanEditProfiles As Boolean
            Get
                Return SelectedProfile.GetType Is GetType(CustomProfile)
            End Get
        End Property

        ''' <summary>
        ''' True from OnListViewIsVisible until DeactivateInteractions; while False, measurement and
        ''' profile changes are deferred.
        ''' </summary>
        Private _isActive As Boolean
        ''' <summary>
        ''' Starts True so the first OnListViewIsVisible rebuilds everything, and is set again by
        ''' each deferred change and by ActivateInteractions.
        ''' </summary>
        Private _isDirty As Boolean
        Private _observableMeasurements As ObservableCollection(Of SingleMeasurement)
        Private _selectedCell As DataGridCellInfo
        ''' <summary>
        ''' Setting a cell only forwards its row item to SelectedMeasurement; the cell itself is not
        ''' stored here.
        ''' </summary>
        Public Property SelectedCell As DataGridCellInfo
            Get
                Return _selectedCell
            End Get
            Set
                ' Nothing is the default DataGridCellInfo, so an empty cell info is skipped, as is
                ' any cell whose item is not a SingleMeasurement.
                If Value <> Nothing Then
                    Dim measurement As SingleMeasurement
                    measurement = TryCast(Value.Item, SingleMeasurement)
                    If measurement IsNot Nothing Then SelectedMeasurement = measurement
                End If
            End Set
        End Property

        ''' <summary>
        ''' Holds a header for every available column, shown or not; whether a column appears in the
        ''' grid is decided per header by AddColumnToGrid and RemoveColumnFromGrid.
        ''' </summary>
        Private _columnHeaders As ObservableCollection(Of ListViewColumnHeader)
        Public ReadOnly Property ColumnHeaders As ObservableCollection(Of ListViewColumnHeader)
            Get
                Return _columnHeaders
            End Get

        End Property

        Private _selectedMeasurement As SingleMeasurement
        Public Property SelectedMeasurement() As SingleMeasurement
            Get
                Return _selectedMeasurement
            End Get
            Set(Value As SingleMeasurement)
                ' Nothing and any measurement with the same id as the current one are ignored, so
                ' setting the same measurement again raises no notifications and sends no change
                ' request.
                If Value IsNot Nothing AndAlso (Not NewSelectedMeasurementIsEqualToOld(Value)) Then
                    _selectedMeasurement = Value
                    RaisePropertyChanged()
                    RaisePropertyChanged(NameOf(CanScrollInSession))
                    MessengerInstance.Send(New RequestChangeSelectedMeasurementMessage(Value))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Treats measurements as equal when they are the same object or carry the same id.
        ''' Measurements without an id all map to Guid.Empty, so with nothing selected (id Empty), a
        ''' new measurement that has no id is also treated as equal and is not selected.
        ''' </summary>
        Private Function NewSelectedMeasurementIsEqualToOld(newValue As SingleMeasurement) As Boolean
            Dim measurementId As Guid = GetMeasurementId(newValue)
            Dim oldMeasurementId As Guid = GetMeasurementId(_selectedMeasurement)

            Return newValue Is _selectedMeasurement OrElse measurementId = oldMeasurementId
        End Function

        ''' <summary>
        ''' Yields Guid.Empty when the measurement is Nothing, has no measurement-id item, or the
        ''' first such item's result data is missing or not a MeasurementId.
        ''' </summary>
        Private Shared Function GetMeasurementId(measurement As SingleMeasurement) As Guid
            Dim measurementId = Guid.Empty
            If measurement IsNot Nothing AndAlso measurement.MeasurementItemCollection.Contains(StandardItemTypes.MeasurementId) Then
                Dim measurementIdObject As MeasurementId = TryCast(measurement.MeasurementItemCollection.Items(StandardItemTypes.MeasurementId).First?.Result?.Data, MeasurementId)
                If measurementIdObject IsNot Nothing Then measurementId = measurementIdObject.Id
            End If

            Return measurementId
        End Function

        ''' <summary>
        ''' The private setter swaps the whole collection and raises both notifications, so bindings
        ''' pick up the new instance and CanScrollInSession is re-read.
        ''' </summary>
        Public Property Measurements As ObservableCollection(Of SingleMeasurement)
            Get
                Return _observableMeasurements
            End Get
            Private Set
                _observableMeasurements = Value
                RaisePropertyChanged()
                RaisePropertyChanged(NameOf(CanScrollInSession))
            End Set
        End Property

        ''' <summary>
        ''' True when the collection exists and holds at least one measurement.
        ''' </summary>
        Public ReadOnly Property CanScrollInSession As Boolean
            Get
                Return If(SessionContainsMeasurements,
                          True, False)
            End Get
        End Property

        Private ReadOnly Property SessionContainsMeasurements As Boolean
            Get
                Return _observableMeasurements IsNot Nothing AndAlso _
                       _observableMeasurements.Count > 0
            End Get
        End Property

        ''' <summary>
        ''' Order matters here: AdjustAutoProfile runs before the measurement collection is created,
        ''' so it takes the empty branch and sets the auto profile to the multi sensor.
        ''' BuildColumnHeaders then reads that adjusted auto profile to decide which columns start
        ''' visible.
        ''' </summary>
        Public Sub New(messenger As GalaSoft.MvvmLight.Messaging.IMessenger, settingsWrapper As SettingsWrapper, profileMenuViewModel As ProfileMenuViewModel)
            MyBase.New(messenger)
            _profileMenuViewModel = profileMenuViewModel
            _autoProfileAdjuster = AutomaticProfileAdjusterFactory.Create(Of ListViewProfileMapper)(_profileMenuViewModel.Profiles.AutoProfile)
            _preferredItemTypesInjector = New PreferredItemTypesInjector(_autoProfileAdjuster, settingsWrapper)
            AdjustAutoProfile()
            _gridInteractions = New GridInteractions(MessengerInstance)
            _clipboardCopyViewModel = New ClipboardCopyViewModel(AddressOf OnCopySelectionToClipboard,
                                                                 AddressOf CanCopySelectionToClipboard,
                                                                 messenger)
            _isActive = False
            _isDirty = True
            _observableMeasurements = New ObservableCollection(Of SingleMeasurement)
            BuildColumnHeaders()

            MessengerInstance.Register(Of ChangeListViewUnitPositionMessage)(Me, AddressOf OnChangeListViewUnitPosition)
            MessengerInstance.Register(Of SelectedMeasurementChangedMessage)(Me, AddressOf OnSelectedMeasurementChanged)
            InitCommands()

            ' Both subscriptions are removed again in Dispose.
            AddHandler _profileMenuViewModel.Pair.PropertyChanged, AddressOf OnProfileContainerPropertyChanged
            AddHandler _preferredItemTypesInjector.PreferredItemTypesChanged, AddressOf OnPreferredAutoProfileItemTypeChanged
        End Sub

        ''' <summary>
        ''' Only a change of the chosen profile or of its item list affects the columns; other pair
        ''' properties are ignored.
        ''' </summary>
        Private Sub OnProfileContainerPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
            If e.PropertyName = NameOf(MeasurementDisplayProfilePair.Profile) OrElse e.PropertyName = NameOf(MeasurementDisplayProfilePair.ProfileMeasurementItems) Then
                HandleColumnPresetChangeIfNotActive()
            End If
        End Sub

        Private Sub OnPreferredAutoProfileItemTypeChanged(sender As Object, e As EventArgs)
            TriggerAutoProfileIfSelected()
        End Sub

        ''' <summary>
        ''' An inactive grid only records that columns are stale; the rebuild then happens in
        ''' OnListViewIsVisible.
        ''' </summary>
        Private Sub HandleColumnPresetChangeIfNotActive()
            If _isActive = False Then
                _isDirty = True
            Else
                HandleColumnPresetChange()
            End If
        End Sub

        ''' <summary>
        ''' Callback passed to ClipboardCopyViewModel. The header row is optional, and the unit flag
        ''' is inverted so values carry units when headers do not. A clipboard failure is only
        ''' logged.
        ''' </summary>
        Private Sub OnCopySelectionToClipboard(selection As IEnumerable (Of DataGridCellInfo), includeHeader As Boolean)
            Dim selectedCells = selection.Select(Function(cell As DataGridCellInfo) New SelectedCell(cell))
            Dim toTableDataConverter = New SelectedCellsToStringTableConverter(includeHeader, Not _isUnitVisibleInHeader)
            Dim listTable = toTableDataConverter.Convert(selectedCells, _columnHeaders.ToList())
            Try
                System.Windows.Clipboard.SetDataObject(listTable)
            Catch ex As Exception
                Log.Error("Could not copy to clipboard.", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Performs the same conversion as the copy callback, always without the header row, and
        ''' returns the table instead of copying it.
        ''' </summary>
        Public Function ConvertSelectionToStringTable(selection As IEnumerable(Of DataGridCellInfo)) As String
            Dim selectedCells = selection.Select(Function(cell As DataGridCellInfo) New SelectedCell(cell))
            Dim toTableDataConverter = New SelectedCellsToStringTableConverter(False, Not _isUnitVisibleInHeader)
            Return toTableDataConverter.Convert(selectedCells, _columnHeaders.ToList())
        End Function

        ''' <summary>
        ''' Clears the clipboard before setting the text; on any failure it logs and shows a failure
        ''' toast through the messenger.
        ''' </summary>
        Private Sub CopyTableToClipboard(table As String)
            Try
                Dim clipboardWrapper As New ClipboardWrapper
                clipboardWrapper.Clear()
                clipboardWrapper.SetText(table)
            Catch ex As Exception
                Log.Log(LogLevel.Errors, "Copy to clipboard failed", ex)
                ShowCopyToClipboardFailed()
            End Try
        End Sub

        ''' <summary>
        ''' Auto-hiding toast; it is shown by whoever handles ShowToastMessage.
        ''' </summary>
        Private Sub ShowCopyToClipboardFailed()
            Dim toast = New ToastFail(My.Resources.ViewModelResources.PasteFailedDialogTitle,
                                      My.Resources.ViewModelResources.PasteFailedDialogBody,
                                      ToastClosingMode.AutoHide)
            Dim message = New ShowToastMessage(toast)
            MessengerInstance.Send(message)
        End Sub

        ''' <summary>
        ''' Copying is enabled whenever a measurement is selected, whichever cells are selected.
        ''' </summary>
        Private Function CanCopySelectionToClipboard() As Boolean
            Dim returnValue As Boolean = True
            If _selectedMeasurement Is Nothing Then
                returnValue = False
            End If
            Return returnValue
        End Function

        ''' <summary>
        ''' Available columns come from the generated list profile, visible ones from the auto
        ''' profile.
        ''' </summary>
        Private Sub BuildColumnHeaders()
            Dim available As IEnumerable(Of MeasurementItemIdentifierTriple) = ProfileDefinitionGenerator.CreateListAvailableColumnsProfile().Items
            Dim active As IEnumerable(Of MeasurementItemIdentifierTriple) = ProfileMenuViewModel.Profiles.AutoProfile.Items
            Dim columnheaderList As List(Of ListViewColumnHeader) = GetColumnHeadersFromTriples(available, active)
            _columnHeaders = New ObservableCollection(Of ListViewColumnHeader)(columnheaderList)
        End Sub

        ''' <summary>
        ''' Creates a header for every available triple. Visible ones get consecutive display
        ''' indexes in the order of the available list, not of the active list. Example: available
        ''' A,B,C,D with active D,B gives B index 0 and D index 1, while A and C stay hidden.
        ''' </summary>
        Private Function GetColumnHeadersFromTriples(
            triples As IEnumerable(Of MeasurementItemIdentifierTriple),
            activeColumnTriples As IEnumerable(Of MeasurementItemIdentifierTriple)) As List(Of ListViewColumnHeader)
            Dim columnHeaders = New List(Of ListViewColumnHeader)
            Dim index As Integer = 0
            For Each Item As MeasurementItemIdentifierTriple In triples
                Dim newColumn = New ListViewColumnHeader(Item, MessengerInstance)

                If activeColumnTriples.Contains(Item) Then
                    newColumn.DisplayIndex = index
                    index += 1
                    newColumn.AddColumnToGrid()
                End If
                columnHeaders.Add(newColumn)
            Next

            Return columnHeaders
        End Function

        ''' <summary>
        ''' Tracking commands are tagged with the category and action names given here. RemoveColumn
        ''' is gated by CanDeleteRow and ResetColumns by CanResetColumns; the others are always
        ''' enabled.
        ''' </summary>
        Private Sub InitCommands()
            _onListViewIsVisibleCommand = New RelayCommand(AddressOf OnListViewIsVisible)
            _onListViewLoadedCommand = New RelayCommand(AddressOf OnListViewLoaded)
            _resetColumnsCommand = New TrackingRelayCommand(AddressOf OnResetColumns, AddressOf CanResetColumns, $"SessionListViewModel", "ResetColumns")
            _switchColumnsCommand = New TrackingRelayCommand(Of ReadOnlyCollection(Of Object))(AddressOf OnChangeColumnsCommand, $"SessionListViewModel", "SwitchColumn")
            _addColumnCommand = New TrackingRelayCommand(Of ReadOnlyCollection(Of Object))(AddressOf OnAddColumnCommand, $"SessionListViewModel", "AddColumn")
            _removeColumnCommand = New TrackingRelayCommand(Of ListViewColumnHeader)(AddressOf OnRemoveColumnCommand, AddressOf CanDeleteRow, $"SessionListViewModel", "RemoveColumn")
        End Sub

        ''' <summary>
        ''' AtValue shows units beside the values, so the header hides them; every other position
        ''' shows them in the header.
        ''' </summary>
        Private Sub OnChangeListViewUnitPosition(msg As ChangeListViewUnitPositionMessage)
            Log.Log(LogLevel.Debugging, "Enter::" & GetHashCode())
            If msg.Content = UnitPosition.AtValue Then
                IsUnitVisibleInHeader = False
            Else
                IsUnitVisibleInHeader = True
            End If
        End Sub

        ''' <summary>
        ''' Measurements are reloaded before the auto profile is adjusted so the adjustment sees
        ''' them. HandleColumnPresetChange then rebuilds the columns, adjusting the auto profile
        ''' again when it is selected. Selection sync and unit settings run on every call, dirty or
        ''' not.
        ''' </summary>
        Private Sub OnListViewIsVisible()
            Log.Log(LogLevel.Debugging, "Enter::" & GetHashCode())
            _isActive = True
            If _isDirty Then
                RebuildMeasurementList()
                TriggerAutoProfileIfSelected()
                HandleColumnPresetChange()
                _isDirty = False
            End If

            SyncSelectionFromViewAndScrollSelectedMeasurementIntoView()
            _gridInteractions.UpdateUnitSettings(Not _isUnitVisibleInHeader)
        End Sub

        Private Sub OnListViewLoaded()
            Log.Log(LogLevel.Debugging, "Enter::" & GetHashCode())
        End Sub

        ''' <summary>
        ''' Handlers are detached first so that the display-index writes during the rebuild do not
        ''' reach HandlePropertyChangedOfListViewColumnHeader and rewrite the profile.
        ''' </summary>
        Private Sub OnResetColumns()
            DettachFromColumnChanges()
            RemoveAllColumns()
            RebuildColumnsFromCurrentColumnPreset()
            If SelectedProfile.GetType Is GetType(CustomProfile) Then AttachToColumnChanges()
        End Sub

        ''' <summary>
        ''' Reset is offered only for non-custom profiles, whose column set comes from the preset.
        ''' </summary>
        Private Function CanResetColumns() As Boolean
            Return Not (SelectedProfile.GetType Is GetType(CustomProfile))
        End Function

        ''' <summary>
        ''' Callers always detach before attaching, so each header holds this handler at most once
        ''' through these paths.
        ''' </summary>
        Private Sub AttachToColumnChanges()
            For Each _ColumnHeader In _columnHeaders
                AddHandler _ColumnHeader.PropertyChanged, AddressOf HandlePropertyChangedOfListViewColumnHeader
            Next
        End Sub

        Private Sub DettachFromColumnChanges()
            For Each _ColumnHeader In _columnHeaders
                RemoveHandler _ColumnHeader.PropertyChanged, AddressOf HandlePropertyChangedOfListViewColumnHeader
            Next
        End Sub

        ''' <summary>
        ''' Removes every header from the grid, shown or not, before the preset is applied again.
        ''' </summary>
        Private Sub RemoveAllColumns()
            Log.Log(LogLevel.Debugging, "Enter::" & GetHashCode())
            For Each _ColumnHeader As ListViewColumnHeader In _columnHeaders
                _ColumnHeader.RemoveColumnFromGrid()
            Next
        End Sub

        ''' <summary>
        ''' Columns follow the order of the selected profile's items. A triple with no matching
        ''' header is skipped and does not use an index. Example: items X,Y,Z with no header for Y
        ''' gives X index 0 and Z index 1.
        ''' </summary>
        Private Sub RebuildColumnsFromCurrentColumnPreset()
            Log.Log(LogLevel.Debugging, "Enter::" & GetHashCode())
            Dim index As Integer = 0
            For Each Item As MeasurementItemIdentifierTriple In SelectedProfile.Items
                Dim matchColumn = _columnHeaders.Where(Function(value) value.Triple.Equals(Item)).FirstOrDefault
                If matchColumn IsNot Nothing Then
                    matchColumn.DisplayIndex = index
                    index +=1
                    matchColumn.AddColumnToGrid()
                End If
            Next
        End Sub

        ''' <summary>
        ''' A display-index change, such as a column drag, writes the visible columns back in their
        ''' new order. For non-custom profiles UpdateCurrentCustomProfile does nothing.
        ''' </summary>
        Private Sub HandlePropertyChangedOfListViewColumnHeader(sender As Object, e As PropertyChangedEventArgs)
            Log.Log(LogLevel.Debugging, "Enter::" & GetHashCode())
            If e.PropertyName Is NameOf(ListViewColumnHeader.DisplayIndex) Then
                Dim orderedColumns = ColumnHeaders.Where(Function(column) column.IsActive).OrderBy(Function(column) column.DisplayIndex)
                UpdateCurrentCustomProfile(orderedColumns)
            End If
        End Sub

        ''' <summary>
        ''' While inactive, the removal is not applied; the dirty flag makes the next visibility
        ''' reload the full list through GetSessionMeasurements.
        ''' </summary>
        Public Sub RemoveMeasurement(measurement As SingleMeasurement)
            If _isActive Then
                _observableMeasurements.Remove(measurement)
            Else
                _isDirty = True
            End If
        End Sub

        ''' <summary>
        ''' While active, the new row can change the detected sensors, so the auto profile and the
        ''' columns are rebuilt. The first added measurement becomes the selection when none exists.
        ''' </summary>
        Public Sub AddMeasurement(measurement As SingleMeasurement)
            If _isActive Then
                _observableMeasurements.Add(measurement)
                TriggerAutoProfileAndRebuild()

                If _selectedMeasurement Is Nothing Then SelectedMeasurement = measurement

                ' The queued work sleeps 100 ms on the dispatcher thread before syncing the
                ' selection and scrolling to the new row.
                GalaSoft.MvvmLight.Threading.DispatcherHelper.RunAsync(Sub()
                                              Thread.Sleep(100)
                                              SyncSelectionFromViewAndScrollSelectedMeasurementIntoView()
                                              ScrollMeasurementIntoView(measurement)
                                          End Sub)
            Else
                _isDirty = True
            End If
        End Sub

        ''' <summary>
        ''' Replaces the collection with a new instance rather than editing it, so any earlier
        ''' reference to Measurements keeps the old rows.
        ''' </summary>
        Public Sub RebuildMeasurementList()
            If GetSessionMeasurements IsNot Nothing Then
                Dim sessionMeasurements = GetSessionMeasurements.Invoke
                Measurements = New ObservableCollection(Of SingleMeasurement)(sessionMeasurements)
            End If
        End Sub

        ''' <summary>
        ''' Auto profile first, then detach, clear and rebuild the columns. Handlers are re-attached
        ''' only for custom profiles, which alone may be reordered. CanEditProfiles is raised
        ''' because the profile type may have changed.
        ''' </summary>
        Private Sub HandleColumnPresetChange()
            Log.Log(LogLevel.Debugging, "Enter::" & GetHashCode())
            If IsAutoProfileSelected Then
                AdjustAutoProfile()
            End If

            DettachFromColumnChanges()
            RemoveAllColumns()
            RebuildColumnsFromCurrentColumnPreset()
            If SelectedProfile.GetType Is GetType(CustomProfile)
                AttachToColumnChanges()
            End If
            RaisePropertyChanged(NameOf(CanEditProfiles))
        End Sub

        ''' <summary>
        ''' Compares the selected profile with the auto profile instance kept by the profile menu.
        ''' </summary>
        Private ReadOnly Property IsAutoProfileSelected As Boolean
            Get
                Return SelectedProfile.Equals(ProfileMenuViewModel.Profiles.AutoProfile)
            End Get
        End Property

        ''' <summary>
        ''' With measurements, the sensors are derived from them; an empty session falls back to the
        ''' multi sensor with no measurement characteristic.
        ''' </summary>
        Private Sub AdjustAutoProfile()
            If SessionContainsMeasurements() Then
                Dim sensors = MeasurementCharacteristicEvaluator.GetSensors(_observableMeasurements)
                _autoProfileAdjuster.AdjustProfileToSensors(sensors, _observableMeasurements)
            Else
                _autoProfileAdjuster.AdjustProfileToSensors(New SensorType() {Sensors.Multi}, MeasurementCharacteristic.Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Public entry used after adding rows; because HandleColumnPresetChange adjusts too, an
        ''' auto profile is adjusted twice per call.
        ''' </summary>
        Public Sub TriggerAutoProfileAndRebuild()
            TriggerAutoProfileIfSelected()
            HandleColumnPresetChange()
        End Sub

        Private Sub TriggerAutoProfileIfSelected()
            If IsAutoProfileSelected Then
                AdjustAutoProfile()
            End If
        End Sub

        ''' <summary>
        ''' Comes from the grid's own selection, which may hold several rows and can differ from
        ''' SelectedMeasurement.
        ''' </summary>
        Public Function GetSelectedMeasurements() As IEnumerable(Of SingleMeasurement)
            Return _gridInteractions.GetSelectedMeasurements()
        End Function

        ''' <summary>
        ''' The message is ignored while nothing is selected here. Otherwise the setter skips
        ''' same-id measurements, and the grid scrolls to whatever selection results.
        ''' </summary>
        Private Sub OnSelectedMeasurementChanged(message As SelectedMeasurementChangedMessage)
            If _selectedMeasurement IsNot Nothing Then
                SelectedMeasurement = message.Content
                _gridInteractions.ScrollMeasurementIntoView(_selectedMeasurement)
            End If
        End Sub

        ''' <summary>
        ''' Marks the data stale but does not set the active flag; that happens in
        ''' OnListViewIsVisible, which then does a full rebuild.
        ''' </summary>
        Public Sub ActivateInteractions()
            Log.Log(LogLevel.Debugging, "Enter::" & GetHashCode())
            _gridInteractions.ActivateInteractions()
            _isDirty = True
        End Sub

        ''' <summary>
        ''' Clears the active flag so that later measurement and profile changes are only recorded
        ''' as dirty.
        ''' </summary>
        Public Sub DeactivateInteractions()
            Log.Log(LogLevel.Debugging, "Enter::" & GetHashCode())
            _gridInteractions.DeactivateInteractions()
            _isActive = False
        End Sub

        Private _switchColumnsCommand As RelayCommand(Of ReadOnlyCollection(Of Object))

        Public ReadOnly Property SwitchColumnsCommand As RelayCommand(Of ReadOnlyCollection(Of Object))
            Get
                Return _switchColumnsCommand
            End Get
        End Property

        ''' <summary>
        ''' Expects parameter 0 to be the shown triple and parameter 1 a ResultSelectionMenuItem
        ''' with the replacement; the edit works on the profile's items, not on the grid headers.
        ''' </summary>
        Private Sub OnChangeColumnsCommand(parameters As ReadOnlyCollection(Of Object))
            Dim oldIdentifier As MeasurementItemIdentifierTriple = TryCast(parameters.Item(0), MeasurementItemIdentifierTriple)
            Dim newIdentifier As MeasurementItemIdentifierTriple = TryCast(parameters.Item(1), ResultSelectionMenuItem).Identifier

            Dim columnitems As List(Of ListViewColumnHeader) = ConvertToColumnItems(SelectedProfile.Items)

            Dim newColumnList As List(Of ListViewColumnHeader)
            newColumnList = ChangeColumn(oldIdentifier, newIdentifier, columnitems)
            UpdateCurrentCustomProfile(newColumnList)
        End Sub

        Private _addColumnCommand As RelayCommand(Of ReadOnlyCollection(Of Object))

        Public ReadOnly Property AddColumnCommand As RelayCommand(Of ReadOnlyCollection(Of Object))
            Get
                Return _addColumnCommand
            End Get
        End Property

        ''' <summary>
        ''' Two parameters mean an index and a menu item; one means a menu item inserted at index 0,
        ''' the front. Any other count does nothing. The add-column popup is closed afterwards.
        ''' </summary>
        Private Sub OnAddColumnCommand(parameters As ReadOnlyCollection(Of Object))
            Dim index As Integer = 0
            Dim identifier As ResultSelectionMenuItem = Nothing
            If parameters.Count = 2 Then
                index = CType(parameters.Item(0), Integer)
                identifier = TryCast(parameters.Item(1), ResultSelectionMenuItem)
            ElseIf parameters.Count = 1 Then
                identifier = TryCast(parameters.Item(0), ResultSelectionMenuItem)
            Else
                Return
            End If

            Dim columnitems As List(Of ListViewColumnHeader) = ConvertToColumnItems(SelectedProfile.Items)

            Dim newColumnList As List(Of ListViewColumnHeader)
            newColumnList = AddColumnAtIndex(index, identifier.Identifier, columnitems)
            UpdateCurrentCustomProfile(newColumnList)
            IsAddColumnButtonPopupOpen = False
        End Sub

        Private _removeColumnCommand As RelayCommand(Of ListViewColumnHeader)

        Public ReadOnly Property RemoveColumnCommand As RelayCommand(Of ListViewColumnHeader)
            Get
                Return _removeColumnCommand
            End Get
        End Property

        ''' <summary>
        ''' Can-execute is refreshed because CanDeleteRow depends on how many items the profile has
        ''' after removal.
        ''' </summary>
        Private Sub OnRemoveColumnCommand(parameter As ListViewColumnHeader)
            Dim columnitems As List(Of ListViewColumnHeader) = ConvertToColumnItems(SelectedProfile.Items)
            Dim newColumnList = RemoveColumnByTriple(parameter.Triple, columnitems)
            UpdateCurrentCustomProfile(newColumnList)

            RemoveColumnCommand.RaiseCanExecuteChanged()
        End Sub

        ''' <summary>
        ''' Only the triples of the given headers are kept, in their order; any other header state
        ''' is dropped. Non-custom profiles are left unchanged.
        ''' </summary>
        Private Sub UpdateCurrentCustomProfile(newColumnHeaders As IEnumerable(Of ListViewColumnHeader))
            Dim profile As CustomProfile = TryCast(SelectedProfile, CustomProfile)
            If profile Is Nothing Then Return

            Dim headerTriplesList As New List(Of MeasurementItemIdentifierTriple)

            For Each header As ListViewColumnHeader In newColumnHeaders
                headerTriplesList.Add(header.Triple)
            Next

            Dim clearedCollection As New List(Of MeasurementItemIdentifierTriple)
            profile.ResetItems(clearedCollection) 'First reset with an empty profile to make sure the items get changed
            profile.ResetItems(headerTriplesList)

            Return
        End Sub

        ''' <summary>
        ''' Wraps each triple in a new temporary header so the edit helpers can work on header
        ''' lists; these headers never enter ColumnHeaders.
        ''' </summary>
        Private Function ConvertToColumnItems(triples As IEnumerable(Of MeasurementItemIdentifierTriple)) As List(Of ListViewColumnHeader)
            Dim columnHeaders = New List(Of ListViewColumnHeader)
            For Each Item As MeasurementItemIdentifierTriple In triples
                Dim newColumn = New ListViewColumnHeader(Item, True, -1, MessengerInstance)
                columnHeaders.Add(newColumn)
            Next

            Return columnHeaders
        End Function

        ''' <summary>
        ''' The new triple takes the old one's place, and any other copy of it is dropped, so
        ''' choosing an already shown column moves it. Example: A,B,C with A switched to C gives
        ''' C,B. If the old triple is absent, the new one is only removed: A,B,C with X switched to
        ''' B gives A,C.
        ''' </summary>
        Private Function ChangeColumn(
            oldTriple As MeasurementItemIdentifierTriple,
            newTriple As MeasurementItemIdentifierTriple,
            currentList As List(Of ListViewColumnHeader)
            ) As List(Of ListViewColumnHeader)

            Dim newColumnHeaders As New List(Of ListViewColumnHeader)

            For Each columnHeader In currentList
                If columnHeader.Triple.Equals(oldTriple) Then
                    newColumnHeaders.Add(New ListViewColumnHeader(newTriple, True, -1, MessengerInstance))
                ElseIf Not columnHeader.Triple.Equals(newTriple) Then
                    newColumnHeaders.Add(columnHeader)
                End If
            Next
            Return newColumnHeaders
        End Function

        ''' <summary>
        ''' Inserts before the item at the given position of the original list. An existing entry
        ''' with the same triple is dropped, so the column moves. The counter advances on every
        ''' item, dropped ones included. For example, A,B,C adding B at 0 gives B,A,C. An index
        ''' equal to the list length appends at the end. An index beyond it inserts nothing.
        ''' </summary>
        Private Function AddColumnAtIndex(
            index As Integer,
            identifier As MeasurementItemIdentifierTriple,
            currentList As List(Of ListViewColumnHeader)
            ) As List(Of ListViewColumnHeader)

            Dim newColumnHeaders As New List(Of ListViewColumnHeader)
            Dim currentIndex As Integer = 0

            ' Example: A,B,C adding C at 1 inserts C before B and then skips the old C, giving
            ' A,C,B.
            For Each columnHeader In currentList
                If currentIndex = index Then
                    newColumnHeaders.Add(New ListViewColumnHeader(identifier, True, -1, MessengerInstance))
                End If

                If columnHeader.Triple.Equals(identifier) Then
                    currentIndex += 1
                Else
                    currentIndex += 1
                    newColumnHeaders.Add(columnHeader)
                End If
            Next
            If currentIndex = index Then
                newColumnHeaders.Add(New ListViewColumnHeader(identifier, True, -1, MessengerInstance))
            End If
            Return newColumnHeaders
        End Function

        ''' <summary>
        ''' Removes every header with the triple; when it is absent the list is returned unchanged.
        ''' </summary>
        Private Function RemoveColumnByTriple(
            oldTriple As MeasurementItemIdentifierTriple,
            currentList As List(Of ListViewColumnHeader)
            ) As List(Of ListViewColumnHeader)

            Dim newColumnHeaders As New List(Of ListViewColumnHeader)
            For Each columnHeader In currentList
                If Not columnHeader.Triple.Equals(oldTriple) Then newColumnHeaders.Add(columnHeader)
            Next
            Return newColumnHeaders
        End Function

        ''' <summary>
        ''' Removal is allowed only while the profile holds more than one item, so the last column
        ''' always stays.
        ''' </summary>
        Private Function CanDeleteRow() As Boolean
            Return SelectedProfile.Items.Count > 1
        End Function

        ''' <summary>
        ''' Falls back to the view's selection when none is held here, then scrolls to the row and
        ''' selects its cells.
        ''' </summary>
        Public Sub SyncSelectionFromViewAndScrollSelectedMeasurementIntoView()
            If _selectedMeasurement Is Nothing Then SelectedMeasurement = GetSelectedMeasurement.Invoke()

            If _selectedMeasurement IsNot Nothing Then
                _gridInteractions.ScrollMeasurementIntoView(_selectedMeasurement)
            End If

            If _selectedMeasurement IsNot Nothing Then
                _gridInteractions.SelectRowCells(_selectedMeasurement)
            End If
        End Sub

        Private Sub ScrollMeasurementIntoView(measurement As SingleMeasurement)
            _gridInteractions.ScrollMeasurementIntoView(measurement)
        End Sub

        Private _isDisposed As Boolean

        ''' <summary>
        ''' Removes the two event subscriptions from the constructor; later calls do nothing more.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not _isDisposed Then
                If disposing Then
                    RemoveHandler _profileMenuViewModel.Pair.PropertyChanged, AddressOf OnProfileContainerPropertyChanged
                    RemoveHandler _preferredItemTypesInjector.PreferredItemTypesChanged, AddressOf OnPreferredAutoProfileItemTypeChanged
                End If
            End If

            _isDisposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Each read builds a new menu view model, so callers get a fresh collection every time.
        ''' </summary>
        Public ReadOnly Property ResultSelectionItems As ReadOnlyCollection(Of ResultSelectionMenuItem)
            Get
                Return New ListResultSelectionMenuViewModel().MenuItems
            End Get
        End Property

        Private _isAddColumnButtonPopupOpen As Boolean
        ''' <summary>
        ''' Bound to the add-column popup; OnAddColumnCommand closes it after inserting a column.
        ''' </summary>
        Public Property IsAddColumnButtonPopupOpen As Boolean
            Get
                Return _isAddColumnButtonPopupOpen
            End Get
            Set(value As Boolean)
                _isAddColumnButtonPopupOpen = value
                RaisePropertyChanged()
            End Set
        End Property
    End Class
End Namespace
