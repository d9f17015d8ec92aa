' Builds the wave graph for the selected finished measurement and keeps its warning banners and
' export commands in step with it. Triggers are a SelectedMeasurementChangedMessage, a unit format
' change, a new WaveTarget or the suppression toggle. Each one reaches UpdateWaveAndWarnings,
' which filters the wave-category items out of the measurement, reorders them and may strip the
' ion chamber rate waves. It then wraps the items in a rendered collection bound to WaveTarget,
' sets the viewport and starts rendering. Rendering is deferred while the view is hidden and
' replayed by IsVisibleChanged. Boolean and string items in the measurement decide the suppression
' message, the pre-pulse warning and the combo mode calibration label.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading
Imports System.Windows
Imports System.Windows.Interop
Imports System.Windows.Media
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.LogWrapper.Base
Imports Obdedex.MeasurementFramework.Common
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Formats.Rendering
Imports Obdedex.MeasurementFramework.Formats.SpecialFormats
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel.Helpers.Session
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Devices.AccuGold.Definitions
Imports DispatcherHelper = Talbelia.Devices.DispatcherHelper

Namespace ViewModels.MeasurementViewModels.Wave

    Partial Public Class WaveViewModelBase : Inherits MeasurementViewModelBase

        ''' <summary>
        ''' Shared logger, so every instance writes under the same category name.
        ''' </summary>
        Private Shared ReadOnly Log As Obdedex.LogWrapper.Logger = New Obdedex.LogWrapper.Logger("Talbelia.AccuGold.ViewModel.RuntimeViewModels.MeasurementViewModels.Wave.WaveViewModelBase")

        ''' <summary>
        ''' Set once by the constructor and exposed for binding.
        ''' </summary>
        Public ReadOnly Property BandwidthFilterViewModel As BandwidthFilterViewModel

        ''' <summary>
        ''' Handed to the Excel exporter together with the current measurement on each export.
        ''' </summary>
        Private ReadOnly _autoProfile As AutoProfile
        ''' <summary>
        ''' Current measurement, or Nothing when no finished measurement is selected. It is assigned
        ''' only in Update, which also resets the suppression override.
        ''' </summary>
        Private _measurement As SingleMeasurement
        ''' <summary>
        ''' Backing field for WaveTarget. It is disposed by the setter when another instance
        ''' replaces it, and again in Dispose.
        ''' </summary>
        Private _waveTarget As ScrollViewerViewModel
        ''' <summary>
        ''' Working list of wave items for the current measurement. BuildWaveItems clears and
        ''' refills this same instance each time, and each new rendered collection receives it.
        ''' </summary>
        Private ReadOnly _waveItems As New MeasurementItemCollection
        ''' <summary>
        ''' Category filter passed to FilterInclude so that only items of the wave category are
        ''' taken from the measurement.
        ''' </summary>
        Private ReadOnly _waveCategoryFilter = New ObservableCollection(Of AbstractType) From {StandardItemTypeCategories.Wave}
        ''' <summary>
        ''' Filter over the current measurement's item collection. It is rebuilt, and the old one
        ''' disposed, on every BuildWaveItems.
        ''' </summary>
        Private _waveFilter As ObservedMeasurementItemCollectionFilterIncludeAbstractType
        ''' <summary>
        ''' Rendered collection shown by the graph. It is replaced on each CreateRenderedWaves, and
        ''' the previous one is disposed under its items' SyncRoot.
        ''' </summary>
        Private _renderedWaves As FormattedMeasurementItemCollectionForGraphRepresentation
        Private _isWaveMessageVisible As Boolean
        Private _isWaveSuppressionOverrideVisible As Boolean
        Private _isWaveICWarningVisible As Boolean
        Private _waveICWarningMessage As String
        Private _isPrePulseEnabledWarningVisible As Boolean
        Private _prePulseEnabledWarningMessage As String
        Private _isComboModeCalibrationLabelVisible As Boolean
        Private _comboModeCalibrationLabel As String
        ''' <summary>
        ''' Identifiers of the three ion chamber rate waves that RemoveIonChamberFromWaveIfNecessary
        ''' strips while waves are suppressed and the user override is off.
        ''' </summary>
        Private ReadOnly _ionChamberDoseRateWaveTriple As New MeasurementItemIdentifierTriple(ItemTypes.DoseRateWave, Sensors.IonChamber, DeviceTypes.AccuGoldUsbDevice)
        Private ReadOnly _ionChamberDAPRateWaveTriple As New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRateWave, Sensors.IonChamber, DeviceTypes.AccuGoldUsbDevice)
        Private ReadOnly _ionChamberDLPRateWaveTriple As New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRateWave, Sensors.IonChamber, DeviceTypes.AccuGoldUsbDevice)
        ''' <summary>
        ''' Identifiers of the digitizer interval items that SortWaveItemsTimeIntervalsToTheBack
        ''' moves to the start of the list.
        ''' </summary>
        Private ReadOnly _prePulseTimeIntervalTriple As New MeasurementItemIdentifierTriple(ItemTypes.PrePulseTimeInterval, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice)
        Private ReadOnly _preMainSignalIntervalTriple As New MeasurementItemIdentifierTriple(ItemTypes.PreMainSignalInterval, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice)
        Private ReadOnly _postMainSignalIntervalTriple As New MeasurementItemIdentifierTriple(ItemTypes.PostMainSignalInterval, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice)
        ''' <summary>
        ''' User override that keeps the ion chamber waves despite suppression. It is flipped by
        ''' ToggleWaveSuppression and reset to False by every Update.
        ''' </summary>
        Private _overrideWaveSuppression As Boolean = False
        ''' <summary>
        ''' Created in the constructor and used by both Excel export commands.
        ''' </summary>
        Private ReadOnly _measurementExporter As IExportAMeasurementToExcel
        ''' <summary>
        ''' Cached result of AreRealWavesPresent, refreshed by UpdateHasWaves; HasWaves,
        ''' WavesAreMissing and CanExportWave read it.
        ''' </summary>
        Private _hasWaves As Boolean
        ''' <summary>
        ''' Marks that Dispose has run, so the managed cleanup in Dispose runs at most once.
        ''' </summary>
        Private _disposedValue As Boolean
        ''' <summary>
        ''' Mirrors the view's visibility as reported through IsVisibleChanged.
        ''' </summary>
        Private _isVisible As Boolean
        ''' <summary>
        ''' Set by BeginRender when it skips rendering because the view is hidden. IsVisibleChanged
        ''' clears it after re-rendering.
        ''' </summary>
        Private _viewIsDirty As Boolean
        ''' <summary>
        ''' The four command fields are recreated by InitCommands, which also runs again on every
        ''' display language change.
        ''' </summary>
        Private _toggleWaveSuppressionButton As UICommand
        Private _copyWaveToClipboardUICommand As UICommand
        Private _exportWaveToExcelUICommand As UICommand
        Private _exportWaveToRunningExcelUICommand As UICommand

        Public Property Visibility As Visibility = Visibility.Collapsed

        Public Overridable Property WaveTarget As ScrollViewerViewModel
            Get
                Return _waveTarget
            End Get
            Set(value As ScrollViewerViewModel)
                ' The target is owned by this view model. The old one has its Loaded handler
                ' detached, so setting the same target again does not attach it twice, and is
                ' disposed only when a different instance replaces it.
                If Not _waveTarget Is Nothing Then
                    RemoveWaveTargetEventHandler()
                    If Not _waveTarget Is value Then _waveTarget.Dispose()
                End If

                _waveTarget = value

                If Not _waveTarget Is Nothing Then AddHandler _waveTarget.Loaded, AddressOf WaveTargetLoaded

                ' Rebuilds for the current measurement so the new target receives rendered waves.
                ' With a Nothing target, IsExisting fails and RenderedWaves is cleared instead.
                ' Because this goes through Update, the suppression override is reset as well.
                Update(_measurement)
            End Set
        End Property

        Private ReadOnly Property WaveItems As MeasurementItemCollection
            Get
                Return _waveItems
            End Get
        End Property

        Public Property RenderedWaves As FormattedMeasurementItemCollectionForGraphRepresentation
            Get
                Return _renderedWaves
            End Get
            Private Set(value As FormattedMeasurementItemCollectionForGraphRepresentation)
                ' The previous collection is disposed and the field cleared before [Set] stores
                ' the new value. HasWaves is raised alongside so that bindings on it refresh with
                ' the graph.
                HandleOldRenderedWaves()

                [Set]("RenderedWaves", _renderedWaves, value, False)

                RaisePropertyChanged("HasWaves")
            End Set
        End Property

        Private Sub RemoveWaveTargetEventHandler()
            RemoveHandler _waveTarget.Loaded, AddressOf WaveTargetLoaded
        End Sub

        ''' <summary>
        ''' Disposal runs while holding the old collection's items SyncRoot, so it is serialized
        ''' with any other code that locks the same object. An InvalidOperationException from the
        ''' old collection is only logged.
        ''' </summary>
        Private Sub HandleOldRenderedWaves()
            Try
                If _renderedWaves Is Nothing Then Return

                SyncLock DirectCast(_renderedWaves.Items, ICollection).SyncRoot
                    Dim oldRenderedWaves = _renderedWaves
                    _renderedWaves = Nothing
                    DisposeOldRenderWaves(oldRenderedWaves)
                End SyncLock
            Catch ex As InvalidOperationException
                Log.Info("Exception during rendering of waves (Disposing of old rendered waves).", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Shared helper used here and in Dispose. It ignores Nothing.
        ''' </summary>
        Private Shared Sub DisposeOldRenderWaves(oldRenderedWaves As FormattedMeasurementItemCollectionForGraphRepresentation)
            If oldRenderedWaves Is Nothing Then Return
            oldRenderedWaves.Dispose()
        End Sub

        ''' <summary>
        ''' Called with the view's visibility. If rendering was skipped while hidden, becoming
        ''' visible runs a full RenderWaves and clears the dirty flag. Becoming hidden only records
        ''' the state.
        ''' </summary>
        Public Sub IsVisibleChanged(ByVal isVisible As Boolean)
            _isVisible = isVisible

            If _isVisible AndAlso _viewIsDirty Then
                RenderWaves()
                _viewIsDirty = False
            End If
        End Sub

        ''' <summary>
        ''' The [Set] calls below raise PropertyChanged only when the value actually differs from
        ''' the stored one.
        ''' </summary>
        Public Property IsWaveMessageVisible As Boolean
            Get
                Return _isWaveMessageVisible
            End Get
            Protected Set(value As Boolean)
                [Set]("IsWaveMessageVisible", _isWaveMessageVisible, value, False)
            End Set
        End Property

        Public Property IsWaveSuppressionOverrideVisible As Boolean
            Get
                Return _isWaveSuppressionOverrideVisible
            End Get
            Private Set(value As Boolean)
                [Set]("IsWaveSuppressionOverrideVisible", _isWaveSuppressionOverrideVisible, value, False)
            End Set
        End Property

        Public Property WaveICWarningMessage As String
            Get
                Return _waveICWarningMessage
            End Get
            Set(value As String)
                [Set]("WaveICWarningMessage", _waveICWarningMessage, value, False)
            End Set
        End Property

        Public Property IsWaveICWarningVisible As Boolean
            Get
                Return _isWaveICWarningVisible
            End Get
            Set(value As Boolean)
                [Set]("IsWaveICWarningVisible", _isWaveICWarningVisible, value, False)
            End Set
        End Property

        Public Property PrePulseEnabledWarningMessage As String
            Get
                Return _prePulseEnabledWarningMessage
            End Get
            Set(value As String)
                [Set]("PrePulseEnabledWarningMessage", _prePulseEnabledWarningMessage, value, False)
            End Set
        End Property

        Public Property IsPrePulseEnabledWarningVisible As Boolean
            Get
                Return _isPrePulseEnabledWarningVisible
            End Get
            Set(value As Boolean)
                [Set]("IsPrePulseEnabledWarningVisible", _isPrePulseEnabledWarningVisible, value, False)
            End Set
        End Property

        Public Property ComboModeCalibrationLabel As String
            Get
                Return _comboModeCalibrationLabel
            End Get
            Set(value As String)
                [Set]("ComboModeCalibrationLabel", _comboModeCalibrationLabel, value, False)
            End Set
        End Property

        Public Property IsComboModeCalibrationLabelVisible As Boolean
            Get
                Return _isComboModeCalibrationLabelVisible
            End Get
            Set(value As Boolean)
                [Set]("IsComboModeCalibrationLabelVisible", _isComboModeCalibrationLabelVisible, value, False)
            End Set
        End Property

        ''' <summary>
        ''' Updated only by UpdateHasWaves; the RenderedWaves setter also raises its change.
        ''' </summary>
        Public ReadOnly Property HasWaves As Boolean
            Get
                Return _hasWaves
            End Get
        End Property

        ''' <summary>
        ''' Returns False when no measurement is selected, so it is True only for a selected
        ''' measurement that has no real waves.
        ''' </summary>
        Public ReadOnly Property WavesAreMissing As Boolean
            Get
                If _measurement Is Nothing Then Return False

                Return Not _hasWaves
            End Get
        End Property

        Public ReadOnly Property ToggleWaveSuppressionButton As UICommand
            Get
                Return _toggleWaveSuppressionButton
            End Get
        End Property

        Public ReadOnly Property CopyWaveToClipboardUICommand As UICommand
            Get
                Return _copyWaveToClipboardUICommand
            End Get
        End Property

        Public ReadOnly Property ExportWaveToExcelUICommand As UICommand
            Get
                Return _exportWaveToExcelUICommand
            End Get
        End Property

        Public ReadOnly Property ExportWaveToRunningExcelUICommand As UICommand
            Get
                Return _exportWaveToRunningExcelUICommand
            End Get
        End Property

        ''' <summary>
        ''' Uses the default MVVM Light messenger.
        ''' </summary>
        Public Sub New(bandwidthFilter As BandwidthFilterViewModel, autoProfile As AutoProfile)
            Me.New(bandwidthFilter, autoProfile, Messenger.Default)
        End Sub

        ''' <summary>
        ''' The order below matters. Commands are built before messaging is registered, so a
        ''' language change always finds them. _measurement is still Nothing at the final Update, so
        ''' construction ends in the empty state.
        ''' </summary>
        Public Sub New(bandwidthFilter As BandwidthFilterViewModel, autoProfile As AutoProfile, messenger As IMessenger)
            MyBase.New(messenger)

            BandwidthFilterViewModel = bandwidthFilter

            _autoProfile = autoProfile

            ' ReSharper disable DoNotCallOverridableMethodsInConstructor
            _measurementExporter = New MeasurementExporter

            ' Runs before any rendered wave collection is created from the standard formats.
            WaveFormatDefinitions.SetStandardFormats()

            InitCommands()
            InitMessaging()

            ' Design mode writes the backing fields directly, bypassing [Set] and change
            ' notification.
            If IsInDesignMode Then LoadDesignTimeDefaults()

            Update(_measurement)
        End Sub

        ''' <summary>
        ''' Builds the four commands, each tagged with tracking names. The three export commands
        ''' share CanExportWave, so they are available only while HasWaves is True. Rerunning this
        ''' on a language change picks up labels and tooltips from the current resources.
        ''' </summary>
        Private Sub InitCommands()
            Dim button As New TrackingRelayCommand(AddressOf ToggleWaveSuppression, "MeasurementWaveViewModel", "ToggleWaveSuppression")
            _toggleWaveSuppressionButton = New UICommand(button, My.Resources.ViewModelResources.WaveSuppressionOverrideButtonText, My.Resources.ViewModelResources.WaveSuppressionOverrideButtonTooltip, False)

            ' Replaces the override text passed above with the text that fits the current
            ' _overrideWaveSuppression.
            SetToggleWaveSuppressionButtonLabelAndTooltip()

            Dim copyWaveToClipboard As New TrackingRelayCommand(AddressOf OnExportWaveToClipboard, AddressOf CanExportWave, "MeasurementWaveViewModel", "CopyWaveToClipboard")
            _copyWaveToClipboardUICommand = New UICommand(copyWaveToClipboard, "", My.Resources.ViewModelResources.MenuItemLabelCopyWave, True)

            Dim exportWaveToExcel As New TrackingRelayCommand(AddressOf OnExportWaveToExcel, AddressOf CanExportWave, "MeasurementWaveViewModel", "ExportToExcel")
            _exportWaveToExcelUICommand = New UICommand(exportWaveToExcel, "", My.Resources.ViewModelResources.MenuItemLabelExportWaveNewInstance, True)

            Dim exportWaveToExcelRunning As New TrackingRelayCommand(AddressOf OnExportWaveToRunningExcel, AddressOf CanExportWave, "MeasurementWaveViewModel", "ExportToRunningExcel")
            _exportWaveToRunningExcelUICommand = New UICommand(exportWaveToExcelRunning, "", My.Resources.ViewModelResources.MenuItemLabelExportWave, True)
        End Sub

        ''' <summary>
        ''' Flips the override and rebuilds the graph. With the override on,
        ''' RemoveIonChamberFromWaveIfNecessary keeps the ion chamber waves even when the
        ''' measurement asks for suppression. The button text switches to the restore wording.
        ''' </summary>
        Private Sub ToggleWaveSuppression()
            _overrideWaveSuppression = Not _overrideWaveSuppression

            SetToggleWaveSuppressionButtonLabelAndTooltip()
            UpdateWaveAndWarnings()
        End Sub

        Private Sub SetToggleWaveSuppressionButtonLabelAndTooltip()
            If _overrideWaveSuppression Then
                _toggleWaveSuppressionButton.Label = My.Resources.ViewModelResources.WaveSuppressionRestoreButtonText
                _toggleWaveSuppressionButton.Tooltip = My.Resources.ViewModelResources.WaveSuppressionRestoreButtonTooltip
            Else
                _toggleWaveSuppressionButton.Label = My.Resources.ViewModelResources.WaveSuppressionOverrideButtonText
                _toggleWaveSuppressionButton.Tooltip = My.Resources.ViewModelResources.WaveSuppressionOverrideButtonTooltip
            End If
        End Sub

        ''' <summary>
        ''' All registrations are removed in Dispose through Unregister(Me).
        ''' </summary>
        Private Sub InitMessaging()
            MessengerInstance.Register(Of SelectedMeasurementChangedMessage)(Me, AddressOf OnSelectedMeasurementChanged)
            MessengerInstance.Register(Of UnitFormatChangedMessage)(Me, AddressOf OnUnitFormatChanged)

            ' On a language change, the commands are recreated with translated labels. An empty
            ' property name is then raised, which by the INotifyPropertyChanged convention tells
            ' bindings that every property may have changed.
            MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, Sub(msg)
                                                                                 InitCommands()

                                                                                 RaisePropertyChanged("")
                                                                             End Sub)
        End Sub

        ''' <summary>
        ''' Sample values shown only in the designer.
        ''' </summary>
        Private Sub LoadDesignTimeDefaults()
            _isWaveMessageVisible = True
            _isWaveSuppressionOverrideVisible = True
            _waveICWarningMessage = "Wave Warning Message"
            _isWaveICWarningVisible = True
            _prePulseEnabledWarningMessage = "PrePulse enabled Warning"
            _isPrePulseEnabledWarningVisible = True
            _comboModeCalibrationLabel = "W/Al Diagnostic"
            _isComboModeCalibrationLabelVisible = True
        End Sub

        ''' <summary>
        ''' Reapplies the suppression button text once the target has loaded.
        ''' </summary>
        Private Sub WaveTargetLoaded(ByVal sender As Object, ByVal e As RoutedEventArgs)
            SetToggleWaveSuppressionButtonLabelAndTooltip()
        End Sub

        ''' <summary>
        ''' Central rebuild. Items are built before RenderWaves so the rendered collection wraps the
        ''' final list, and HasWaves is current before the warnings and the derived hook run. With
        ''' no target, or for an extended-mode parent measurement, rendered waves are dropped and a
        ''' BitmapCache on the target is replaced.
        ''' </summary>
        Private Sub UpdateWaveAndWarnings()
            If IsExisting() Then
                BuildWaveItems()
                RenderWaves()
                UpdateLegend()
                UpdateWaveSuppressionAndWarning()
                UpdateWaveAndWarningsInternal(HasWaves, _waveItems, _measurement)
            Else
                RenderedWaves = Nothing
                RenewBitmapCacheOnTarget()
            End If
        End Sub

        ''' <summary>
        ''' Hook for derived classes. It runs last, after the items, rendering, legend and warnings
        ''' are rebuilt, and does nothing here.
        ''' </summary>
        Protected Overridable Sub UpdateWaveAndWarningsInternal(hasWaves As Boolean, waveItems As MeasurementItemCollection, measurement As SingleMeasurement)

        End Sub

        ''' <summary>
        ''' True only when a target exists and the measurement is not an extended-mode parent.
        ''' </summary>
        Private Function IsExisting() As Boolean
            If WaveTarget Is Nothing Then Return False
            If IsExtendedMeasurementModeParent() Then Return False

            Return True
        End Function

        ''' <summary>
        ''' Outside extended measurement mode this returns False. In extended mode a measurement
        ''' counts as a parent unless it has a VirtualMeasurementFlag item whose Boolean is True. A
        ''' missing item or a non-Boolean result also counts as a parent. Example: extended mode on
        ''' and flag False gives True, so IsExisting fails and no waves are shown.
        ''' </summary>
        Private Function IsExtendedMeasurementModeParent() As Boolean
            If Not IsExtendedMeasurementMode() Then Return False

            Dim virtualMeasurementFlagItem = _measurement?.MeasurementItemCollection?.Items(StandardItemTypes.VirtualMeasurementFlag)?.FirstOrDefault()

            If virtualMeasurementFlagItem Is Nothing Then Return True

            Dim isVirtualMeasurementFlagSet = TryCast(virtualMeasurementFlagItem.Result, ValueOfBoolean)
            If isVirtualMeasurementFlagSet Is Nothing Then Return True

            Return Not isVirtualMeasurementFlagSet.Data
        End Function

        ''' <summary>
        ''' Runs filter, copy, reorder, suppression removal and then HasWaves, so HasWaves reflects
        ''' the list after removal. Example: a measurement whose only real wave is an ion chamber
        ''' DoseRateWave and which is suppressed ends with HasWaves False, which disables the export
        ''' commands.
        ''' </summary>
        Private Sub BuildWaveItems()
            SetWaveItemsFilter()
            SetWaveItems()
            SortWaveItemsTimeIntervalsToTheBack()
            RemoveIonChamberFromWaveIfNecessary()
            UpdateHasWaves()

            RaisePropertyChanged("WaveItems")
        End Sub

        ''' <summary>
        ''' Disposes the old filter before creating the new one. With no measurement, an empty
        ''' collection is filtered so the later steps work on an empty list.
        ''' </summary>
        Private Sub SetWaveItemsFilter()
            If _waveFilter IsNot Nothing Then
                _waveFilter.Dispose()
                _waveFilter = Nothing
            End If

            If _measurement IsNot Nothing Then
                _waveFilter = New ObservedMeasurementItemCollectionFilterIncludeAbstractType(_measurement.MeasurementItemCollection)
            Else
                _waveFilter = New ObservedMeasurementItemCollectionFilterIncludeAbstractType(New MeasurementItemCollection)
            End If
        End Sub

        ''' <summary>
        ''' Drops items with no result or whose result type is exactly ValueEmpty. The check
        ''' compares types exactly, so subclasses of ValueEmpty are kept.
        ''' </summary>
        Private Sub SetWaveItems()
            _waveItems.Clear()
            Dim newWaveItems = _waveFilter.FilterInclude(_waveCategoryFilter)
            _waveItems.AddOrSetRange(newWaveItems.Where(Function(i) i.Result IsNot Nothing AndAlso i.Result.GetType IsNot GetType(ValueEmpty)))
        End Sub

        ''' <summary>
        ''' Each interval item found is moved to index 0, in the order PrePulse, PreMain, PostMain.
        ''' The list therefore starts PostMain, PreMain, PrePulse, followed by the remaining items
        ''' in their filtered order. Presence is tested by item type, but the item is fetched by its
        ''' digitizer triple.
        ''' </summary>
        Private Sub SortWaveItemsTimeIntervalsToTheBack()
            If _waveItems.Contains(ItemTypes.PrePulseTimeInterval) Then
                Dim prePulseItem = _waveItems.Item(_prePulseTimeIntervalTriple)
                _waveItems.Remove(prePulseItem)
                _waveItems.Insert(0, prePulseItem)
            End If

            If _waveItems.Contains(ItemTypes.PreMainSignalInterval) Then
                Dim preMainItem = _waveItems.Item(_preMainSignalIntervalTriple)
                _waveItems.Remove(preMainItem)
                _waveItems.Insert(0, preMainItem)
            End If

            If _waveItems.Contains(ItemTypes.PostMainSignalInterval) Then
                Dim postMainItem = _waveItems.Item(_postMainSignalIntervalTriple)
                _waveItems.Remove(postMainItem)
                _waveItems.Insert(0, postMainItem)
            End If
        End Sub

        ''' <summary>
        ''' WavesAreMissing is raised as well because it derives from _hasWaves.
        ''' </summary>
        Private Sub UpdateHasWaves()
            If WaveItems IsNot Nothing Then _hasWaves = AreRealWavesPresent() Else _hasWaves = False
            RaisePropertyChanged("HasWaves")
            RaisePropertyChanged("WavesAreMissing")
        End Sub

        ''' <summary>
        ''' Only these eight wave types count as real waves; interval items alone leave HasWaves
        ''' False. Example: a list holding only PrePulseTimeInterval and PostMainSignalInterval
        ''' gives False.
        ''' </summary>
        Private Function AreRealWavesPresent() As Boolean
            Return _waveItems.ItemTypes.Contains(ItemTypes.CurrentWave) _
                    OrElse _waveItems.ItemTypes.Contains(ItemTypes.DoseRateWave) _
                    OrElse _waveItems.ItemTypes.Contains(ItemTypes.DoseAreaProductRateWave) _
                    OrElse _waveItems.ItemTypes.Contains(ItemTypes.DoseLengthProductRateWave) _
                    OrElse _waveItems.ItemTypes.Contains(ItemTypes.KVWave) _
                    OrElse _waveItems.ItemTypes.Contains(ItemTypes.IlluminanceWave) _
                    OrElse _waveItems.ItemTypes.Contains(ItemTypes.LuminanceWave) _
                    OrElse _waveItems.ItemTypes.Contains(ItemTypes.VoltageWave)
        End Function

        ''' <summary>
        ''' Removes nothing when the user override is on, or when the measurement neither asks for
        ''' suppression nor reports a wave longer than the buffer.
        ''' </summary>
        Private Sub RemoveIonChamberFromWaveIfNecessary()
            If _overrideWaveSuppression OrElse Not GetWaveSuppressionFromMeasurement() Then Return

            RemoveWave(_ionChamberDoseRateWaveTriple)
            RemoveWave(_ionChamberDAPRateWaveTriple)
            RemoveWave(_ionChamberDLPRateWaveTriple)
        End Sub

        ''' <summary>
        ''' Identifiers that are not present are ignored.
        ''' </summary>
        Private Sub RemoveWave(ByVal waveIdentifier As MeasurementItemIdentifierTriple)
            If Not WaveItems.Contains(waveIdentifier) Then Return

            Dim waveToRemove As MeasurementItem = WaveItems.Item(waveIdentifier)
            WaveItems.Remove(waveToRemove)
        End Sub

        ''' <summary>
        ''' Each call builds a new rendered collection and sets the viewport to the Duration item,
        ''' but rendering starts only for a finished measurement. Exceptions are logged and
        ''' swallowed, so UpdateWaveAndWarnings still goes on to the legend and warnings.
        ''' </summary>
        Private Sub RenderWaves()
            Try
                LogRenderMode()
                CreateRenderedWaves()
                SetViewPort()

                If IsMeasurementNotNullAndFinished() Then
                    BeginRender()
                End If
            Catch e As Exception
                Log.Error("Error occurred during rendering the wave.", e)
            End Try
        End Sub

        ''' <summary>
        ''' Rendering requires a measurement in the Finished state.
        ''' </summary>
        Private Function IsMeasurementNotNullAndFinished() As Boolean
            Return _measurement IsNot Nothing AndAlso _measurement.MeasurementState = MeasurementState.Finished
        End Function

        ''' <summary>
        ''' The first viewport spans 0 to the Duration item on the dispatcher.
        ''' SetViewportToMainSignal replaces it when rendering begins.
        ''' </summary>
        Private Sub SetViewPort()
            DispatcherHelper.DispatchInvokeIfNecessary(Sub()
                                                           WaveTarget.GraphTransforms.SetViewPort(0, GetDuration(_measurement), 0, 1000000000)
                                                       End Sub)
        End Sub

        ''' <summary>
        ''' When the view is hidden, only the dirty flag is set. IsVisibleChanged later calls
        ''' RenderWaves, which returns here with _isVisible True.
        ''' </summary>
        Private Sub BeginRender()
            If _isVisible Then
                SetViewportToMainSignal()
                DispatcherHelper.DispatchInvokeIfNecessary(Sub() WaveTarget.BeginRender())
            Else
                _viewIsDirty = True
            End If
        End Sub

        ''' <summary>
        ''' Extended measurement mode, or a detected pre-pulse without combo mode, uses the partial
        ''' viewport. Every other case uses the full viewport. The viewport variable is typed
        ''' Object, so Min and Max are read late-bound. The vertical range is the same fixed span
        ''' used in SetViewPort.
        ''' </summary>
        Protected Sub SetViewportToMainSignal()
            Dim viewport As Object = Nothing

            ' Example: a pre-pulse measurement in combo mode, outside extended mode, takes the
            ' full viewport branch.
            If IsExtendedMeasurementMode() OrElse (IsDentalMode() AndAlso Not IsComboMode()) Then
                viewport = CalculatePartialWaveViewport()
            Else
                viewport = CalculateFullWaveViewport()
            End If

            DispatcherHelper.DispatchInvokeIfNecessary(Sub()
                                                           WaveTarget.GraphTransforms.SetViewPort(viewport.Min, viewport.Max, 0, 1000000000)
                                                       End Sub)
        End Sub

        ''' <summary>
        ''' Each of the three mode checks reads the first item of its type and returns its Boolean.
        ''' A missing measurement, a missing item or a non-Boolean result all give False.
        ''' </summary>
        Private Function IsExtendedMeasurementMode() As Boolean
            Dim isExtendedMeasurementModeItem = _measurement?.MeasurementItemCollection?.Items(ItemTypes.IsExtendedMeasurementMode)?.FirstOrDefault()
            If isExtendedMeasurementModeItem Is Nothing Then Return False

            Dim isExtendedMeasurementModeFlag = TryCast(isExtendedMeasurementModeItem.Result, ValueOfBoolean)
            If isExtendedMeasurementModeFlag Is Nothing Then Return False

            Return isExtendedMeasurementModeFlag.Data
        End Function

        ''' <summary>
        ''' Dental mode is read from the PrePulseDetected item.
        ''' </summary>
        Private Function IsDentalMode() As Boolean
            Dim isDentalModeItem = _measurement?.MeasurementItemCollection?.Items(ItemTypes.PrePulseDetected)?.FirstOrDefault()
            If isDentalModeItem Is Nothing Then Return False

            Dim isDentalModeFlag = TryCast(isDentalModeItem.Result, ValueOfBoolean)
            If isDentalModeFlag Is Nothing Then Return False

            Return isDentalModeFlag.Data
        End Function

        Private Function IsComboMode() As Boolean
            Dim isComboModeItem = _measurement?.MeasurementItemCollection?.Items(ItemTypes.IsComboModeEnabled)?.FirstOrDefault()
            If isComboModeItem Is Nothing Then Return False

            Dim isComboModeFlag = TryCast(isComboModeItem.Result, ValueOfBoolean)
            If isComboModeFlag Is Nothing Then Return False

            Return isComboModeFlag.Data
        End Function

        ''' <summary>
        ''' Pads the total duration by ten percent on both sides. Example: a total duration of 2.0
        ''' gives -0.2 to 2.2. With no measurement the range is 0 to 0, and a non-numeric duration
        ''' gives NaN bounds.
        ''' </summary>
        Private Function CalculateFullWaveViewport() As Range(Of Double)
            Dim min As Double = 0.0
            Dim max As Double = GetTotalDuration(_measurement)

            min -= 0.1 * max
            max += 0.1 * max

            Return New Range(Of Double)(min, max)
        End Function

        ''' <summary>
        ''' A Static local in an instance method keeps its value per instance, so the render mode
        ''' and tier are logged once for each view model.
        ''' </summary>
        Private Sub LogRenderMode()
            Static wasLogged As Object = False

            If Not CBool(wasLogged) Then
                ' Render mode is read on the dispatcher because it goes through the target's
                ' presentation source.
                DispatcherHelper.DispatchInvokeIfNecessary(AddressOf LogOriginalRenderMode)
                LogRenderTier()
                wasLogged = True
            End If
        End Sub

        ''' <summary>
        ''' Logs only once the target is loaded, since PresentationSource.FromVisual returns Nothing
        ''' for a visual that is not connected to a source.
        ''' </summary>
        Private Sub LogOriginalRenderMode()
            If WaveTarget IsNot Nothing AndAlso WaveTarget.IsLoaded Then
                Log.Debug("Original Render Mode: " & GetRenderMode().ToString)
            End If
        End Sub

        ''' <summary>
        ''' RenderCapability.Tier holds the tier in its high 16 bits, so shifting right by 16 gives
        ''' 0, 1 or 2. Any other value is logged as unknown.
        ''' </summary>
        Private Shared Sub LogRenderTier()
            Dim tier = RenderCapability.Tier
            Log.Debug("Render Tier: " & tier)
            tier >>= 16
            Select Case tier
                Case 0
                    Log.Debug("Rendering Tier 0 - No graphics hardware acceleration. The DirectX version level is less than version 7.0. ")
                Case 1
                    Log.Debug("Rendering Tier 1 - Partial graphics hardware acceleration. The DirectX version level is greater than or equal to version 7.0, and lesser than version 9.0. ")
                Case 2
                    Log.Debug("Rendering Tier 2 - Most graphics features use graphics hardware acceleration. The DirectX version level is greater than or equal to version 9.0. ")
                Case Else
                    Log.Debug("Rendering Tier " & tier & " - unknown")
            End Select
        End Sub

        Private Function GetRenderMode() As RenderMode
            Return TryCast(PresentationSource.FromVisual(WaveTarget), HwndSource).CompositionTarget.RenderMode
        End Function

        ''' <summary>
        ''' Runs on the dispatcher because it creates graph objects tied to WaveTarget. The grid is
        ''' filled only after the waves object exists because each grid element takes its
        ''' GlobalViewPortData. The black zero line is added after the overridable grid lines.
        ''' </summary>
        Private Sub CreateRenderedWaves()
            Call DispatcherHelper.DispatchInvokeIfNecessary(Sub()
                                                                ' NOTICE: Don't use static FormatCollection here for Thread-Safety reasons!
                                                                ' The static FormatCollection will stay alive after this instance of WaveViewModelBase has been disposed.
                                                                ' So the FormattedMeasurementItemCollectionForGraphRepresentation keeps a reference creating a memory leak.
                                                                Dim graphFormatCollection As FormatCollection = New FormatCollectionForGraphRepresentations(StandardFormatFactory.StandardFormats)
                                                                ' The lambda runs on the dispatcher, so this is that
                                                                ' thread's culture.
                                                                Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
                                                                Dim myGrid As New ObservableCollectionOfGraphRenderable
                                                                Dim newWaves As New FormattedMeasurementItemCollectionForGraphRepresentation(graphFormatCollection, WaveItems, culture, WaveTarget, myGrid)
                                                                AddGridLines(myGrid, newWaves)
                                                                myGrid.Add(New WaveGridZeroLine(New GridPathFormat() With {.StrokeColor = Brushes.Black, .StrokeThickness = 1.0}, newWaves.GlobalViewPortData))

                                                                ' Going through the property setter disposes the
                                                                ' previous rendered collection.
                                                                RenderedWaves = newWaves
                                                            End Sub)
        End Sub

        ''' <summary>
        ''' Default grid of vertical lines and horizontal lines scaled in gray per second, which
        ''' derived classes may replace. Both arguments must be non-null.
        ''' </summary>
        Protected Overridable Sub AddGridLines(myGrid As ObservableCollectionOfGraphRenderable, newWaves As FormattedMeasurementItemCollectionForGraphRepresentation)
            If myGrid Is Nothing Then Throw New ArgumentNullException("myGrid")
            If newWaves Is Nothing Then Throw New ArgumentNullException("newWaves")

            myGrid.Add(New WaveGridVerticalLines(New GridPathFormat(), newWaves.GlobalViewPortData))
            myGrid.Add(New WaveGridHorizontalLines(New GridPathFormat, newWaves.GlobalViewPortData, StandardUnits.GrayPerSecond))
        End Sub

        ''' <summary>
        ''' Hook called after rendering; it is empty here.
        ''' </summary>
        Protected Overridable Sub UpdateLegend()

        End Sub

        ''' <summary>
        ''' With no measurement, the message area and calibration label are hidden and the warning
        ''' text is cleared.
        ''' </summary>
        Private Sub UpdateWaveSuppressionAndWarning()
            If _measurement IsNot Nothing Then UpdateWaveSuppressionAndWarningFromMeasurement() Else ResetWaveSuppressionAndWarning()
        End Sub

        ''' <summary>
        ''' The override button is shown only when the warning message id equals
        ''' IchWaveMessageWaveModeOff. The pre-pulse and combo checks run afterwards and can set
        ''' IsWaveMessageVisible back to True, so the message area shows whenever any of the three
        ''' applies.
        ''' </summary>
        Private Sub UpdateWaveSuppressionAndWarningFromMeasurement()
            IsWaveMessageVisible = GetWaveSuppressionFromMeasurement()

            If IsWaveMessageVisible Then
                IsWaveSuppressionOverrideVisible = GetWaveSuppressionOverride()
                WaveICWarningMessage = GetWaveWarningMessage()
                IsWaveICWarningVisible = True
            Else
                WaveICWarningMessage = String.Empty
                IsWaveSuppressionOverrideVisible = False
                IsWaveICWarningVisible = False
            End If

            UpdatePrePulseEnabledWarning()
            UpdateComboModeCalibrationLabel()
        End Sub

        ''' <summary>
        ''' Shows the fixed pre-pulse warning text and forces the message area visible.
        ''' </summary>
        Private Sub UpdatePrePulseEnabledWarning()
            If TryGetPrePulseDetectionEnabled() Then
                IsWaveMessageVisible = True
                IsPrePulseEnabledWarningVisible = True
                PrePulseEnabledWarningMessage = My.Resources.ViewModelResources.PrePulseWaveWarningMessage
            Else
                IsPrePulseEnabledWarningVisible = False
            End If
        End Sub

        ''' <summary>
        ''' The label appears only when combo mode is on and the calibration title is not blank.
        ''' Example: combo on with an empty title keeps it hidden.
        ''' </summary>
        Private Sub UpdateComboModeCalibrationLabel()
            Dim isComboModeEnabled = TryGetIsComboModeEnabled()
            Dim calibrationLabel = GetCalibrationLabel()
            ' ReSharper disable once ConvertIfStatementToReturnStatement
            If isComboModeEnabled AndAlso Not String.IsNullOrWhiteSpace(calibrationLabel) Then
                IsWaveMessageVisible = True
                IsComboModeCalibrationLabelVisible = True
                ComboModeCalibrationLabel = calibrationLabel
            Else
                IsComboModeCalibrationLabelVisible = False
            End If
        End Sub

        ''' <summary>
        ''' True when the measurement asks to suppress waves or reports the wave longer than the
        ''' buffer. Any exception while reading, such as a result that is not ValueOfBoolean, gives
        ''' False.
        ''' </summary>
        Private Function GetWaveSuppressionFromMeasurement() As Boolean
            Try
                Dim isWaveSuppressed As Boolean = TryGetWaveSuppressionFromMeasurement()
                Dim isLongWave = TryGetWaveToLongForBufferFromMeasurement()

                If isWaveSuppressed OrElse isLongWave Then Return True

                Return False
            Catch e As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Reads the first SuppressWave item. CType throws if its result is not ValueOfBoolean, and
        ''' the caller catches that.
        ''' </summary>
        Private Function TryGetWaveSuppressionFromMeasurement() As Boolean
            If _measurement Is Nothing Then Return False
            If _measurement.MeasurementItemCollection.Contains(ItemTypes.SuppressWave) Then
                Return CType(_measurement.MeasurementItemCollection.Items(ItemTypes.SuppressWave).First().Result, ValueOfBoolean).Data
            End If

            Return False
        End Function

        ''' <summary>
        ''' Returns a Boolean boxed as Object, which the caller's OrElse converts.
        ''' </summary>
        Private Function TryGetWaveToLongForBufferFromMeasurement() As Object
            If _measurement Is Nothing Then Return False
            If _measurement.MeasurementItemCollection.Contains(ItemTypes.IsLongerThanWaveBuffer) Then
                Return CType(_measurement.MeasurementItemCollection.Items(ItemTypes.IsLongerThanWaveBuffer).First().Result, ValueOfBoolean).Data
            End If

            Return False
        End Function

        ''' <summary>
        ''' An explicit PrePulseDetectionEnabled item takes precedence over PrePulseDetected.
        ''' Example: Enabled False with a Detected item present gives False, while no Enabled item
        ''' with Detected present gives True.
        ''' </summary>
        Private Function TryGetPrePulseDetectionEnabled() As Boolean
            If _measurement Is Nothing Then Return False

            If _measurement.MeasurementItemCollection.Contains(ItemTypes.PrePulseDetectionEnabled) Then
                Return CType(_measurement.MeasurementItemCollection.Items(ItemTypes.PrePulseDetectionEnabled).First().Result, ValueOfBoolean).Data
            ElseIf _measurement.MeasurementItemCollection.Contains(ItemTypes.PrePulseDetected) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Also visible to Friend code. Unlike IsComboMode, it throws when the first
        ''' IsComboModeEnabled result is not ValueOfBoolean rather than returning False.
        ''' </summary>
        Protected Friend Function TryGetIsComboModeEnabled() As Boolean
            If _measurement Is Nothing Then Return False

            If _measurement.MeasurementItemCollection.Contains(ItemTypes.IsComboModeEnabled) Then Return CType(_measurement.MeasurementItemCollection.Items(ItemTypes.IsComboModeEnabled).First().Result, ValueOfBoolean).Data


            Return False
        End Function

        ''' <summary>
        ''' Returns an empty string when there is no measurement or no CalibrationTitle item;
        ''' otherwise returns the late-bound Data of the first such item.
        ''' </summary>
        Private Function GetCalibrationLabel() As String
            If _measurement Is Nothing Then Return String.Empty

            Dim item = _measurement.MeasurementItemCollection.Items(ItemTypes.CalibrationTitle).FirstOrDefault()

            If item Is Nothing Then Return String.Empty
            Return item.Result.Data
        End Function

        ''' <summary>
        ''' Any exception gives False, which hides the override button.
        ''' </summary>
        Private Function GetWaveSuppressionOverride() As Boolean
            Try
                Return TryGetWaveWarningMessageIdFromMeasurement() = "IchWaveMessageWaveModeOff"
            Catch e As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Uses the message id stored in the measurement as a resource key. Any exception gives an
        ''' empty message.
        ''' </summary>
        Private Function GetWaveWarningMessage() As String
            Try
                Return TryGetWarningTextFromResource(TryGetWaveWarningMessageIdFromMeasurement())
            Catch e As Exception
                Return ""
            End Try
        End Function

        Private Function TryGetWaveWarningMessageIdFromMeasurement() As String
            If _measurement Is Nothing Then Return String.Empty

            If _measurement.MeasurementItemCollection.Contains(ItemTypes.WaveWarningMessage) Then
                Return CType(_measurement.MeasurementItemCollection.Items(ItemTypes.WaveWarningMessage).First().Result, ValueOfString).Data
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' Falls back to IchWaveMessageDefault only when the resource lookup throws.
        ''' </summary>
        Private Shared Function TryGetWarningTextFromResource(warningId As String)
            Try
                Return My.Resources.ViewModelResources.ResourceManager.GetString(warningId)
            Catch e As Exception
                Return My.Resources.ViewModelResources.IchWaveMessageDefault
            End Try
        End Function

        ''' <summary>
        ''' Hides the message area and the calibration label and clears the IC warning text.
        ''' </summary>
        Private Sub ResetWaveSuppressionAndWarning()
            IsWaveMessageVisible = False
            WaveICWarningMessage = String.Empty
            IsComboModeCalibrationLabelVisible = False
        End Sub

        ''' <summary>
        ''' Rebuilds for the current measurement without going through Update, so the user's
        ''' suppression override is kept.
        ''' </summary>
        Private Sub OnUnitFormatChanged(message As UnitFormatChangedMessage)
            UpdateWaveAndWarnings()
        End Sub

        ''' <summary>
        ''' Every measurement change resets the override to False, so an override chosen for one
        ''' measurement is not carried to the next.
        ''' </summary>
        Private Sub Update(ByVal measurement As SingleMeasurement)
            _measurement = measurement

            ResetWaveSuppressionOverride()

            UpdateWaveAndWarnings()
        End Sub

        Private Sub ResetWaveSuppressionOverride()
            _overrideWaveSuppression = False
            SetToggleWaveSuppressionButtonLabelAndTooltip()
        End Sub

        ''' <summary>
        ''' Only a finished measurement is shown. A Nothing or unfinished selection renews the
        ''' bitmap cache first and then clears the view through Update(Nothing).
        ''' </summary>
        Private Sub OnSelectedMeasurementChanged(message As SelectedMeasurementChangedMessage)
            Log.Log(LogLevel.Action, "{0} ({1}): SelectedMeasurementChangedMessage received", MyBase.GetType().ToString(), GetHashCode())
            If message.Content IsNot Nothing AndAlso message.Content.MeasurementState = MeasurementState.Finished Then
                Update(message.Content)
            Else
                RenewBitmapCacheOnTarget()
                Update(Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Replaces only a cache mode of exactly BitmapCache with a fresh instance; any other cache
        ''' mode, or none, is left alone.
        ''' </summary>
        Private Sub RenewBitmapCacheOnTarget()
            If WaveTarget IsNot Nothing Then
                If WaveTarget.CacheMode IsNot Nothing AndAlso WaveTarget.CacheMode.GetType Is GetType(BitmapCache) Then
                    WaveTarget.CacheMode = New BitmapCache
                End If
            End If
        End Sub

        ''' <summary>
        ''' Protected access to the current measurement's Duration value, returned as Object.
        ''' </summary>
        Protected Overloads Function GetDuration() As Object
            Return GetDuration(_measurement)
        End Function

        ''' <summary>
        ''' Reads the first Duration item. The result is 0 when there is no measurement or no such
        ''' item.
        ''' </summary>
        Private Overloads Shared Function GetDuration(ByVal measurement As SingleMeasurement) As Double
            If measurement Is Nothing Then Return 0.0

            Dim durationItem As MeasurementItem = measurement.MeasurementItemCollection.Items(ItemTypes.Duration).FirstOrDefault()

            Return GetDurationValue(durationItem)
        End Function

        ''' <summary>
        ''' Prefers TotalDuration and falls back to Duration; only the full viewport uses it.
        ''' </summary>
        Private Overloads Shared Function GetTotalDuration(ByVal measurement As SingleMeasurement) As Double
            If measurement Is Nothing Then Return 0.0

            Dim totalDurationItemType = GetAvailableDurationItemType(measurement)
            Dim totalDurationItem = measurement.MeasurementItemCollection.Items(totalDurationItemType).FirstOrDefault()

            Return GetDurationValue(totalDurationItem)
        End Function

        Private Shared Function GetAvailableDurationItemType(measurement As SingleMeasurement) As ItemType
            Return If(measurement.MeasurementItemCollection.Contains(ItemTypes.TotalDuration), ItemTypes.TotalDuration, ItemTypes.Duration)
        End Function

        ''' <summary>
        ''' A missing item gives 0 and a non-numeric value gives NaN; otherwise the late-bound value
        ''' is converted to Double. Example: Data "abc" gives NaN, while Data 1.5 gives 1.5.
        ''' </summary>
        Private Overloads Shared Function GetDurationValue(durationItem As MeasurementItem) As Double
            If durationItem IsNot Nothing Then
                Dim value = durationItem.Result.Data

                If Not IsNumeric(value) Then Return Double.NaN

                Return value
            Else
                Return 0.0
            End If
        End Function

        ''' <summary>
        ''' Each export re-checks CanExportWave, so a call made without the command's CanExecute
        ''' check still does nothing when there are no real waves.
        ''' </summary>
        Private Sub OnExportWaveToClipboard()
            If Not CanExportWave() Then Return

            Dim clipboardCopier As New WaveClipboardCopier
            Call clipboardCopier.CopyWaveToClipboard(_measurement)
        End Sub

        ''' <summary>
        ''' Exports the whole current measurement with the auto profile into a new Excel instance.
        ''' </summary>
        Private Sub OnExportWaveToExcel()
            If Not CanExportWave() Then Return
            Call _measurementExporter.ExportToNewExcel(_measurement, _autoProfile)
        End Sub

        ''' <summary>
        ''' Same export as above, but into an already running Excel.
        ''' </summary>
        Private Sub OnExportWaveToRunningExcel()
            If Not CanExportWave() Then Return
            Call _measurementExporter.ExportToRunningExcel(_measurement, _autoProfile)
        End Sub

        Private Function CanExportWave() As Boolean
            Return HasWaves
        End Function

#Region "IDisposable Support"

        ''' <summary>
        ''' Base disposal runs first. _disposedValue is set after any call, so the managed cleanup
        ''' runs at most once, and only if the first call passes disposing True.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)

            If Not _disposedValue Then
                If disposing Then
                    ' NOTICE: dispose managed state (managed objects).
                    ' Unregistered first, so no later message rebuilds the waves on the disposed
                    ' target and items.
                    MessengerInstance.Unregister(Me)

                    ' Detaches the Loaded handler before disposing the target so that
                    ' WaveTargetLoaded is no longer called.
                    If Not _waveTarget Is Nothing Then
                        RemoveWaveTargetEventHandler()
                        _waveTarget.Dispose()
                    End If

                    If _waveFilter IsNot Nothing Then _waveFilter.Dispose()

                    ' The item list is cleared before it is disposed.
                    If _waveItems IsNot Nothing Then
                        _waveItems.Clear()
                        _waveItems.Dispose()
                    End If

                    ' The field is cleared before disposal, as in HandleOldRenderedWaves, so
                    ' nothing reads a disposed collection through RenderedWaves.
                    Dim oldRenderedWaves = _renderedWaves
                    _renderedWaves = Nothing
                    DisposeOldRenderWaves(oldRenderedWaves)
                End If
            End If

            _disposedValue = True
        End Sub

#End Region

    End Class

End Namespace
