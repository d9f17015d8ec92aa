' Builds the list tab's grid, with one row per measurement of the current session and one column
' per item triple. Model events (session, profile, selected measurement, state becoming Stable)
' and collection changes of the session's measurements all run similar steps in this order: adjust
' the list profile to the sensors, rebuild the triples, rebuild the columns, rebuild the rows,
' then restore the selection from the model. The order matters because columns and row filters
' both read _itemTriples. Selection flows both ways between SelectedMeasurementPair and the
' model's shared pair, and commands switch between profile-only and all-values mode or move the
' selection.
Option Strict On
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Common
Imports Obdedex.MeasurementFramework.Converters
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Session
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.ViewModel.ListTab
Imports Talbelia.Devices.CommonTypes
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input

''' <summary>
''' Disposable because it subscribes to the session's measurement collection and owns the row pairs,
''' which are disposed whenever the rows are rebuilt.
''' </summary>
Public NotInheritable Class ListTabViewModel : Inherits ObservableObject : Implements IDisposable
    Private Shared ReadOnly Log As New Obdedex.LogWrapper.Logger

#Region "fields"
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive the model's events; it is assigned
    ''' from ViewModelLocator in the constructor.
    ''' </summary>
    Private WithEvents _model As Model
    ''' <summary>
    ''' Shared selection holder: every rebuild reads its Measurement to reselect the row, and
    ''' navigation and row selection write to it.
    ''' </summary>
    Private ReadOnly _modelPair As MeasurementDisplayProfilePair
    Private _dataGridColumns As ObservableCollection(Of DataGridColumn)
    Private _isShowingAllValues As Boolean
    ''' <summary>
    ''' One pair per session measurement; it is replaced as a whole through InternalMeasurements
    ''' rather than edited item by item.
    ''' </summary>
    Private WithEvents _measurementPairs As New ObservableCollection(Of MeasurementMeasurementItemFilterPair)
    Private _selectedMeasurementPair As MeasurementMeasurementItemFilterPair
    Private _session As MeasurementSession
    ''' <summary>
    ''' Kept in a field so the same delegate is added to and removed from each session's measurement
    ''' collection.
    ''' </summary>
    Private ReadOnly _measurementListChangedHandler As EventHandler(Of NotifyCollectionChangedEventArgs)
    Private _showAllValuesCommand As UICommand
    Private _showProfileValuesOnlyCommand As UICommand
    Private _deleteMeasurementCommand As RelayCommand
    Private _navigateUpCommand As RelayCommand
    Private _navigateDownCommand As RelayCommand
    Private _exportCommand As RelayCommand
    ''' <summary>
    ''' Identifies the displayed columns in order; it is cleared and refilled in place, so the
    ''' instance given to each row filter stays the same object.
    ''' </summary>
    Private ReadOnly _itemTriples As New ObservableCollectionAddRange(Of MeasurementItemIdentifierTriple)
    Private ReadOnly _measurementToIndexWithExtractedSignConverter As New MeasurementItemCollectionToHierarchicalIndexConverter
    Private ReadOnly _measurementToMeasurementItemConverter As New MeasurementItemCollectionToMeasurementItem
    Private ReadOnly _measurementItemResultDataToValueAndUnit As New TrimmedResultDataToValueAndUnit
    ''' <summary>
    ''' Created once; the profile adjuster modifies it to match the sensors, and the triple builder
    ''' and the exporter both read it.
    ''' </summary>
    Private ReadOnly _listProfile As ViewingProfile = (New ProfileDefinitionGenerator).CreateListBaseProfile
    Private ReadOnly _profileAdjuster As AutomaticProfileAdjuster
    ''' <summary>
    ''' Used only by CopyColumnsToDataGrid.
    ''' </summary>
    Private ReadOnly _copyColumnsLock As New Object
#End Region

    Public Sub New()
        _model = ViewModelLocator.Model
        _modelPair = Model.Pair
        _isShowingAllValues = False
        _measurementListChangedHandler = AddressOf HandleMeasurementListChanged
        ' The adjuster is bound to _listProfile, so its adjustments change the profile the columns
        ' are built from.
        _profileAdjuster = Talbelia.Devices.AutomaticProfileAdjusterFactory.Create(_listProfile)
        'after deleting the last sensor, display the U0 columns by setting an empty sensor
        _profileAdjuster.DoNotIncludeTypes.Add(Talbelia.Devices.ItemTypes.Empty)
        ' Commands are created first; HandleSessionChanged then attaches to the model's current
        ' session and fills triples, columns and rows for the first time.
        BuildCommands()
        HandleSessionChanged()
    End Sub

    ''' <summary>
    ''' Runs when measurements are added to or removed from the session; sensors may have changed,
    ''' so the profile is adjusted before triples, columns and rows are rebuilt.
    ''' </summary>
    Private Sub HandleMeasurementListChanged(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        AdjustProfileToSensors()
        BuildItemTriples(_itemTriples)
        RebuildColumns()
        BuildMeasurementList()
        HandleSelectedMeasurementChanged(_modelPair.Measurement)
    End Sub

    ''' <summary>
    ''' Collects all pairs first and assigns them once, so the old pairs are disposed and
    ''' Measurements is raised a single time instead of once per measurement.
    ''' </summary>
    Private Sub BuildMeasurementList()
        Dim buildMeasurementPairs = New List(Of MeasurementMeasurementItemFilterPair)
        For Each measurement In _session.Measurements.Items
            Dim measurementPair = BuildMeasurementPair(measurement)
            buildMeasurementPairs.Add(measurementPair)
        Next
        [InternalMeasurements] = New ObservableCollection(Of MeasurementMeasurementItemFilterPair)(buildMeasurementPairs)
    End Sub

    ''' <summary>
    ''' The row's filter is limited to the current _itemTriples, so each row exposes only items that
    ''' have a column; it must run after BuildItemTriples.
    ''' </summary>
    Private Function BuildMeasurementPair(ByVal measurement As SingleMeasurement) As MeasurementMeasurementItemFilterPair
        Dim measurementItemsFilter = New ObservedMeasurementItemCollectionFilterIncludeMeasurementItemIdentifierTriple(measurement.MeasurementItemCollection)
        measurementItemsFilter.FilterInclude(_itemTriples)
        Return New MeasurementMeasurementItemFilterPair With {
            .Measurement = measurement,
            .MeasurementItems = measurementItemsFilter}
    End Function

    Public ReadOnly Property Model As Model
        Get
            Return _model
        End Get
    End Property

    Public ReadOnly Property DataGridColumns As ObservableCollection(Of DataGridColumn)
        Get
            Return _dataGridColumns
        End Get
    End Property

    Public Property IsShowingAllValues As Boolean
        Get
            Return _isShowingAllValues
        End Get
        Set(ByVal value As Boolean)
            ' Both properties are raised because IsShowingProfileValuesOnly is derived from this
            ' field; requery refreshes the two toggle commands, whose CanExecute depends on it.
            ' The rebuild runs even if the value did not change.
            _isShowingAllValues = value
            RaisePropertyChanged("IsShowingAllValues")
            RaisePropertyChanged("IsShowingProfileValuesOnly")
            CommandManager.InvalidateRequerySuggested()
            HandleProfileChanged()
        End Set
    End Property

    Public ReadOnly Property Measurements As ObservableCollection(Of MeasurementMeasurementItemFilterPair)
        Get
            Return _measurementPairs
        End Get
    End Property

    Private WriteOnly Property InternalMeasurements As ObservableCollection(Of MeasurementMeasurementItemFilterPair)
        Set(ByVal value As ObservableCollection(Of MeasurementMeasurementItemFilterPair))
            ' The old pairs are disposed before the reference is swapped; the old collection
            ' itself is left as it was.
            DisposeMeasurementPairsElements()
            _measurementPairs = value
            RaisePropertyChanged("Measurements")
        End Set
    End Property

    Private Sub DisposeMeasurementPairsElements()
        If _measurementPairs IsNot Nothing Then
            For Each item In _measurementPairs
                item.Dispose()
            Next
        End If
    End Sub

    Public ReadOnly Property IsShowingProfileValuesOnly As Boolean
        Get
            Return Not _isShowingAllValues
        End Get
    End Property

    Public ReadOnly Property ShowAllValuesCommand As UICommand
        Get
            Return _showAllValuesCommand
        End Get
    End Property

    Public ReadOnly Property ShowProfileValuesCommand As UICommand
        Get
            Return _showProfileValuesOnlyCommand
        End Get
    End Property

    Public ReadOnly Property DeleteMeasurementCommand As RelayCommand
        Get
            Return _deleteMeasurementCommand
        End Get
    End Property

    Public ReadOnly Property NavigateUpCommand As RelayCommand
        Get
            Return _navigateUpCommand
        End Get
    End Property

    Public ReadOnly Property NavigateDownCommand As RelayCommand
        Get
            Return _navigateDownCommand
        End Get
    End Property

    Public ReadOnly Property ExportCommand As RelayCommand
        Get
            Return _exportCommand
        End Get
    End Property

    Public Property SelectedMeasurementPair As MeasurementMeasurementItemFilterPair
        Get
            Return _selectedMeasurementPair
        End Get
        Set(ByVal value As MeasurementMeasurementItemFilterPair)
            ' Only a different reference is handled. The field changes at once, while the model
            ' write and the notification are dispatched asynchronously.
            If value IsNot _selectedMeasurementPair Then
                _selectedMeasurementPair = value
                Talbelia.Devices.DispatcherHelper.DispatchAsync(
                Sub()
                    ' The model is written only when it holds a different measurement, so a
                    ' selection that came from the model is not written back; a Nothing value
                    ' leaves the model's selection unchanged.
                    If value IsNot Nothing AndAlso _modelPair.Measurement IsNot value.Measurement Then
                        _modelPair.Measurement = value.Measurement
                    End If
                    RaisePropertyChanged("SelectedMeasurementPair")
                End Sub)
            End If
        End Set
    End Property

    Public ReadOnly Property ListProfile As ViewingProfile
        Get
            Return _listProfile
        End Get
    End Property

    ''' <summary>
    ''' "Early" data binding works pretty good for the data grid.
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">event arguments</param>
    Private Sub _model_ProfileChanged(ByVal sender As Object, ByVal e As ViewingProfileEventArgs) Handles _model.ProfileChanged
        ' A profile change keeps the sensor adjustment as it is and rebuilds triples, columns and
        ' rows; old pairs are disposed through the InternalMeasurements setter.
        BuildItemTriples(_itemTriples)
        RebuildColumns()
        BuildMeasurementList()
        HandleSelectedMeasurementChanged(_modelPair.Measurement)
    End Sub

    Private Sub ModelSessionChanged(ByVal sender As Object, ByVal e As MeasurementSessionEventArgs) Handles _model.SessionChanged
        HandleSessionChanged()
    End Sub

    Private Sub HandleSessionChanged()
        ' Attaching comes first so that _session is the new session before BuildMeasurementList
        ' reads _session.Measurements; AdjustProfileToSensors and BuildItemTriples read
        ' _model.Session directly.
        AttachToMeasurements()
        ClearMeasurementPairs()
        AdjustProfileToSensors()
        BuildItemTriples(_itemTriples)
        RebuildColumns()
        BuildMeasurementList()
        HandleSelectedMeasurementChanged(_modelPair.Measurement)
    End Sub

    Private Sub ClearMeasurementPairs()
        ' Pairs are disposed and then removed, so the later InternalMeasurements setter finds an
        ' empty collection and disposes nothing twice.
        DisposeMeasurementPairsElements()
        _measurementPairs.Clear()
    End Sub

    Private Sub AttachToMeasurements()
        ' Unsubscribes from the previous session before switching, so changes to an old session's
        ' measurements no longer trigger rebuilds.
        If _session IsNot Nothing Then
            RemoveHandler _session.Measurements.CollectionChanged, _measurementListChangedHandler
        End If
        _session = _model.Session
        If _session IsNot Nothing Then
            AddHandler _session.Measurements.CollectionChanged, _measurementListChangedHandler
        End If
    End Sub

    Private Sub AdjustProfileToSensors()
        ' Sensor types come from every measurement in the session; because the constructor
        ' excludes the Empty type, deleting the last sensor still leaves the U0 columns shown.
        Dim sensorTypes = MeasurementCharacteristicEvaluator.GetSensors(_model.Session.Measurements.Items)
        _profileAdjuster.AdjustProfileToSensors(sensorTypes.ToList, _model.Session.Measurements.Items)
    End Sub

    ''' <summary>
    ''' builds the data
    ''' </summary>
    Private Sub BuildItemTriples(ByVal itemTriples As ObservableCollectionAddRange(Of MeasurementItemIdentifierTriple))
        Dim builder = New ListTripleBuilder(_listProfile, _model.Session.Measurements.Items)
        With builder
            .IncludeHierarchicalIndex()
            .IncludeStartTimeTriple()
            .IncludeTriplesFromProfile()
            ' Session triples are added only in all-values mode; profile-only mode keeps index,
            ' start time, profile and comment triples.
            If _isShowingAllValues Then
                .IncludeTriplesFromSession()
            End If
            .IncludeCommentTriple()
            .PurgeTripleDoubles()
        End With
        itemTriples.Clear()
        ' Refilled in place after the clear, so the instance referenced elsewhere is updated
        ' rather than replaced.
        itemTriples.AddOrSetRange(builder.Triples)
    End Sub

    ''' <summary>
    ''' for the command "ShowAllValues" and "ShowProfileValuesOnly"
    ''' </summary>
    Private Sub HandleProfileChanged()
        ' Unlike the profile event handler, the rows are cleared first; the sensor adjustment is
        ' not repeated because only the display mode changed.
        ClearMeasurementPairs()
        BuildItemTriples(_itemTriples)
        RebuildColumns()
        BuildMeasurementList()
        HandleSelectedMeasurementChanged(_modelPair.Measurement)
    End Sub

    ''' <summary>
    ''' "Early" data binding works pretty good for the data grid.
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">event arguments</param>
    Private Sub ModelSelectedMeasurementChanged(ByVal sender As Object, ByVal e As SingleMeasurementEventArgs) Handles _model.SelectedMeasurementChanged
        ' Sensors are re-evaluated first because a changed sensor type of the selected measurement
        ' can change the displayed units.
        AdjustProfileToSensors()
        'needs sensor modification columns displayed (pressure sensor type change changes units of displayed item)
        HandleSelectedMeasurementChanged(_modelPair.Measurement)
    End Sub

    Private Sub HandleSelectedMeasurementChanged(ByVal selectedMeasurement As SingleMeasurement)
        ' If the measurement has no row in the current list, FindPair returns Nothing and the
        ' selection is cleared as well.
        If selectedMeasurement Is Nothing Then
            SelectedMeasurementPair = Nothing
        Else
            Dim foundPair = FindPair(selectedMeasurement)
            SelectedMeasurementPair = foundPair
        End If
    End Sub

    Private Function FindPair(ByVal selectedMeasurement As SingleMeasurement) As MeasurementMeasurementItemFilterPair
        ' Matches by reference, not by value, so only the exact measurement object in the session
        ' is found.
        Dim foundMeasurementItemFilterPairs = From item In _measurementPairs Where item.Measurement Is selectedMeasurement
        If foundMeasurementItemFilterPairs.Count = 0 Then
            FindPair = Nothing
        Else
            FindPair = foundMeasurementItemFilterPairs.First
        End If
    End Function

    ''' <summary>
    ''' actually does nothing yet
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">event arguments</param>
    Private Sub ModelSelectedMeasurementStateChanged(ByVal sender As Object, ByVal e As SingleMeasurementEventArgs) Handles _model.SelectedMeasurementStateChanged
        'actually nothing yet
    End Sub

    ''' <summary>
    ''' "early" data binding works quite acceptable here, although an update of the data grid is needed
    ''' </summary>
    ''' <param name="sender">the data source</param>
    ''' <param name="e">event args</param>
    Private Sub _model_SelectedMeasurementStateChangedWithEventArgs(ByVal sender As Object, ByVal e As MeasurementStateChangedEventArgs) Handles _model.SelectedMeasurementStateChangedWithEventArgs
        ' Only a transition to Stable triggers the rebuild; other states leave the grid unchanged.
        If e.NewState = MeasurementState.Stable Then
            AdjustProfileToSensors()
            BuildItemTriples(_itemTriples)
            RebuildColumns()
            BuildMeasurementList()
            HandleSelectedMeasurementChanged(_modelPair.Measurement)
        End If
    End Sub

    Private Sub BuildCommands()
        ' Each toggle can execute only in the opposite mode, so at most one of the two is enabled;
        ' both go through IsShowingAllValues, which rebuilds the grid.
        Dim showAllValues = New RelayCommand(
        Sub()
            IsShowingAllValues = True
        End Sub,
        Function() IsShowingProfileValuesOnly)
        _showAllValuesCommand = New UICommand(
            showAllValues, My.Resources.ViewModelResources.CommandLabelListShowAllValues, My.Resources.ViewModelResources.CommandTooltipListShowAll, True)

        Dim showProfileValuesOnly = New RelayCommand(
        Sub()
            IsShowingAllValues = False
        End Sub,
        Function() IsShowingAllValues)
        _showProfileValuesOnlyCommand = New UICommand(
            showProfileValuesOnly, My.Resources.ViewModelResources.CommandLabelListProfileOnly, My.Resources.ViewModelResources.CommandTooltipListProfileOnly, True)

        'defined in the model
        _deleteMeasurementCommand = _model.DeleteMeasurementCommand

        ' Export is enabled only while the session holds at least one measurement.
        _exportCommand = New RelayCommand(AddressOf OnExport, AddressOf CanExport)

        ' The navigation commands have no CanExecute; bounds are clamped inside the handlers.
        _navigateUpCommand = New RelayCommand(AddressOf NavigateUp)
        _navigateDownCommand = New RelayCommand(AddressOf NavigateDown)
    End Sub

    Private Sub NavigateUp()
        ' Without a selected measurement there is no index to move from, so only a trace is
        ' written.
        If Not _model.IsMeasurementSelected Then
            Log.Trace("Exit: no measurement for tracking the state")
        Else
            Dim indexReplace = GetCurrentMeasurementIndex()
            indexReplace -= 1 'the row above
            ' Clamped at the first row: from index 0 the result is -1, set back to 0, which
            ' reselects the first measurement.
            If indexReplace < 0 Then indexReplace = 0
            SelectMeasurementByIndex(indexReplace)
        End If
    End Sub

    Private Function GetCurrentMeasurementIndex() As Integer
        Return [Model].Session.Measurements.Items.IndexOf([Model].Pair.Measurement)
    End Function

    ''' <summary>
    ''' Only the model's selection is written; SelectedMeasurementPair is not set here.
    ''' </summary>
    Private Sub SelectMeasurementByIndex(ByVal index As Integer)
        Dim newMeasurement = Model.Session.Measurements.Items(index)
        _modelPair.Measurement = newMeasurement
    End Sub

    Private Sub NavigateDown()
        If Not _model.IsMeasurementSelected Then
            Log.Trace("Exit: no measurement for tracking the state")
        Else
            Dim indexReplace = GetCurrentMeasurementIndex()
            indexReplace += 1 'the row below
            Dim highestIndex = GetHighestMeasurementIndex()
            ' Clamped at the last row: with 5 measurements and index 4 selected, 5 exceeds the
            ' highest index 4 and is set back to 4.
            If indexReplace > highestIndex Then indexReplace = highestIndex
            SelectMeasurementByIndex(indexReplace)
        End If
    End Sub

    Public Sub OnExport()
        ' The exporter receives the adjusted list profile and the whole session; the all-values
        ' mode is not passed to it.
        Dim exporter As New ListExporter(_listProfile, _model.Session)
        exporter.Export()
    End Sub

    Private Function CanExport() As Boolean
        Return Model.Session.Measurements.Items.Count > 0
    End Function

    Private Function GetHighestMeasurementIndex() As Integer
        Return [Model].Session.Measurements.Items.Count - 1
    End Function

    Private Sub RebuildColumns()
        ' A new collection is created on every rebuild instead of editing the old one, and the
        ' property change tells bindings to take the new instance.
        _dataGridColumns = New ObservableCollection(Of DataGridColumn)
        AddTripleColumns()
        RaisePropertyChanged("DataGridColumns")
    End Sub

    Private Sub AddTripleColumns()
        For Each triple In _itemTriples
            AddItemTypeColumn(triple)
        Next
    End Sub

    Private Sub AddItemTypeColumn(ByVal itemTypeTriple As MeasurementItemIdentifierTriple)
        ' The variable names are crossed but so is the assignment below, so the header's
        ' ItemTypeLabel gets the item type's short label and SensorTypeLabel gets the sensor
        ' type's label.
        Dim itemTypeLabel As String = itemTypeTriple.SensorType.LabelResource.Label
        Dim sensorTypeLabel As String = itemTypeTriple.ItemType.LabelResource.LabelShort
        Dim templateColumn = New DataGridTemplateColumn()

        Dim headerLabel = New ItemTypeSensorTypeLabelPair With {
            .ItemTypeLabel = sensorTypeLabel,
            .SensorTypeLabel = itemTypeLabel
        }

        Dim cellTemplate = BuildColumnDataTemplate(itemTypeTriple)

        templateColumn.Header = headerLabel
        templateColumn.IsReadOnly = True
        templateColumn.CellTemplate = cellTemplate
        ' Caps each column at 500 units so long values are trimmed by the text block instead of
        ' widening the grid.
        templateColumn.MaxWidth = 500.0
        _dataGridColumns.Add(templateColumn)
    End Sub

    ''' <summary>
    ''' Each column gets its own template because the converter parameter is the column's triple:
    ''' the Grid's DataContext becomes the one item the converter selects from the row's filtered
    ''' items, and the TextBlock shows it as value and unit.
    ''' </summary>
    Private Function BuildColumnDataTemplate(ByVal itemTypeTriple As MeasurementItemIdentifierTriple) As DataTemplate
        'create new data template
        Dim dataTemplate = New DataTemplate() With {
            .DataType = GetType(MeasurementMeasurementItemFilterPair)
        }

        'create data binding
        Dim contentBinding = New Binding("MeasurementItems.FilteredMeasurementItems")
        contentBinding.Converter = _measurementToMeasurementItemConverter
        contentBinding.ConverterParameter = itemTypeTriple

        'binds value and units - more useful here with styles
        Dim multiBinding As New MultiBinding
        ' The empty path binds the Grid's DataContext, so the converter gets the measurement item
        ' itself together with its Result.Data.
        multiBinding.Bindings.Add(New Binding(""))
        multiBinding.Bindings.Add(New Binding("Result.Data"))
        multiBinding.Converter = _measurementItemResultDataToValueAndUnit

        'create one content control per item and set its data context
        Dim borderControlFactory = New FrameworkElementFactory(GetType(Grid))
        borderControlFactory.SetBinding(FrameworkElement.DataContextProperty, contentBinding)
        ' Adds 5 units of space on the left and right of each cell.
        borderControlFactory.SetValue(FrameworkElement.MarginProperty, New Thickness(5.0, 0.0, 5.0, 0.0))

        'create the text block and set the data context in a way that it can show value and unit in one text control
        Dim textBinding = New FrameworkElementFactory(GetType(TextBlock))
        textBinding.SetBinding(TextBlock.TextProperty, multiBinding)
        ' Text that does not fit the column is cut at a word boundary and ends with an ellipsis.
        textBinding.SetValue(TextBlock.TextTrimmingProperty, TextTrimming.WordEllipsis)

        'compose the control tree and store it in the template 
        borderControlFactory.AppendChild(textBinding)
        dataTemplate.VisualTree = borderControlFactory

        BuildColumnDataTemplate = dataTemplate
    End Function

    ''' <summary>
    ''' copy the columns to the data grid - note: this will prevent back binding correctly!
    ''' </summary>
    ''' <param name="listTabDataGrid">the current data grid</param>
    Public Sub CopyColumnsToDataGrid(ByVal listTabDataGrid As DataGrid)
        SyncLock _copyColumnsLock
            ' The grid receives the same column instances held in DataGridColumns, not copies; its
            ' old columns are removed first.
            listTabDataGrid.Columns.Clear()
            For Each col In DataGridColumns
                listTabDataGrid.Columns.Add(col)
            Next
        End SyncLock
    End Sub

    ''' <summary>
    '''  for screenshot issues: select the current item and unselect it to force an update of the selected item
    ''' </summary>
    ''' <param name="listTabDataGrid">the current data grid</param>
    Public Sub ForceUpdateOfSelectedItemInDataGrid(ByVal listTabDataGrid As DataGrid)
        Dim current = SelectedMeasurementPair
        ' Setting Nothing before the same pair forces the grid to register a selection change even
        ' when the pair did not change.
        listTabDataGrid.SelectedItem = Nothing
        listTabDataGrid.SelectedItem = current
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' So ermitteln Sie redundante Aufrufe.

    ' IDisposable
    Protected Sub Dispose(ByVal disposing As Boolean)
        ' Cleanup runs only once; later calls skip it because the flag is set after the first
        ' call.
        If Not Me.disposedValue Then
            If disposing Then
                ' The session handler is detached, then the pairs and the triple collection are disposed here.
                If _session IsNot Nothing Then
                    ' Detaching stops later measurement changes from triggering rebuilds on a
                    ' disposed instance.
                    RemoveHandler _session.Measurements.CollectionChanged, _measurementListChangedHandler
                End If
                DisposeMeasurementPairsElements()
                _itemTriples.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie Bereinigungscode in Dispose(ByVal disposing As Boolean) ein.
        Dispose(True)
        ' Dispose(True) has already run the cleanup, so finalization is suppressed.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
