' Builds the wave graph view model for the AccuGold wave tab. Each rebuild runs through
' UpdateWaveAndWarnings: the selected measurement's items are filtered to the wave category,
' reordered and pruned, then turned into a formatted, renderable collection drawn on WaveTarget.
' The same pass sets the ion chamber suppression and pre-pulse warnings. Model events and the
' WaveTarget setter start that pass, so nothing is built until a target is assigned. A user
' override flag decides whether the suppressed ion chamber wave is shown, and it is reset whenever
' the measurement changes.
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports GalaSoft.MvvmLight.Command
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Threading
Imports Talbelia.Devices
Imports System.Windows
Imports System.Windows.Media

Partial Public Class WaveViewModelBase
    Inherits GalaSoft.MvvmLight.ViewModelBase
    Implements IDisposable

#Region "Fields"
    ''' <summary>
    ''' Property names passed to RaisePropertyChanged, so bindings on the matching public properties
    ''' refresh.
    ''' </summary>
    Private Const IsWaveMessageVisiblePN As String = "IsWaveMessageVisible"
    Private Const IsWaveSuppressionOverrideVisiblePN As String = "IsWaveSuppressionOverrideVisible"
    Private Const WaveICWarningMessagePN As String = "WaveICWarningMessage"
    Private Const PrePulseEnabledWarningMessagePN As String = "PrePulseEnabledWarningMessage"
    Private Const HasWavesPN As String = "HasWaves"
    ''' <summary>
    ''' Identifies the digitizer's Duration and TotalDuration items, which GetDurationSeconds uses
    ''' to size the horizontal view port.
    ''' </summary>
    Private Shared ReadOnly DurationTriple As New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceTypes.AccuGoldDevice)
    Private Shared ReadOnly TotalDurationTriple As New MeasurementItemIdentifierTriple(ItemTypes.TotalDuration, Sensors.Digitizer, DeviceTypes.AccuGoldDevice)
    Private Shared ReadOnly Log As New Logger("Talbelia.ViewModel.WaveViewModelBase")
    Private WithEvents _model As Model
    Private _waveTarget As ScrollViewerViewModel
    ''' <summary>
    ''' The single wave category passed to FilterInclude; only items in this category become wave
    ''' items.
    ''' </summary>
    Private ReadOnly _waveCategoryFilter As Object = New ObservableCollection(Of AbstractType) From {StandardItemTypeCategories.Wave}
    Private ReadOnly _waveItems As New MeasurementItemCollection
    ''' <summary>
    ''' Recreated on every rebuild by SetWaveItemsFilter, which disposes the previous instance
    ''' first.
    ''' </summary>
    Private _wavefilter As ObservedMeasurementItemCollectionFilterIncludeAbstractType
    ''' <summary>
    ''' Owned by this view model: the RenderedWaves setter and Dispose dispose the instance being
    ''' replaced.
    ''' </summary>
    Private _renderedWaves As FormattedMeasurementItemCollectionForGraphRepresentation
    Private _isWaveMessageVisible As Boolean
    Private _isWaveSuppressionOverrideVisible As Boolean
    Private _isWaveICWarningVisible As Boolean
    Private _waveICWarningMessage As String
    Private _isPrePulseEnabledWarningVisible As Boolean
    Private _prePulseEnabledWarningMessage As String
    ''' <summary>
    ''' The ion chamber dose rate wave that RemoveIonChamberFromWaveIfNecessary drops while
    ''' suppression is active.
    ''' </summary>
    Private ReadOnly _ionChamberWaveTriple As New MeasurementItemIdentifierTriple(ItemTypes.DoseRateWave, Sensors.IonChamber, DeviceTypes.AccuGoldDevice)
    Private ReadOnly _toggleWaveSuppressionButton As UICommand
    ''' <summary>
    ''' When True, suppression is ignored and the ion chamber wave stays in the graph; Update sets
    ''' it back to False for every new measurement.
    ''' </summary>
    Private _overrideWaveSuppression As Boolean = False
    Private ReadOnly _bandwidthFilterViewModel As Talbelia.AccuGold.ViewModel.WaveTab.BandwidthFilterViewModel
    Private _hasWaves As Boolean
    Private _disposedValue As Boolean
#End Region  ' Fields


#Region "Constructors"
    ''' <summary>
    ''' The parameterless constructor takes the shared model from ViewModelLocator.
    ''' </summary>
    Public Sub New()
        MyClass.New(ViewModelLocator.Model)
    End Sub
    ''' <summary>
    ''' The button is created before anything calls SetToggleWaveSuppressionButtonLabelAndTooltip,
    ''' because that method writes to it.
    ''' </summary>
    Public Sub New(ByVal model As Model)
        _model = model
        _bandwidthFilterViewModel = ViewModelLocator.BandwidthFilterViewModel
        _toggleWaveSuppressionButton = New UICommand( _
            New RelayCommand(AddressOf ToggleWaveSuppression), _
            ViewModelResources.WaveSuppressionOverrideButtonText, _
            ViewModelResources.WaveSuppressionOverrideButtonTooltip, _
            False)
        SetToggleWaveSuppressionButtonLabelAndTooltip()

        If (IsInDesignMode) Then
            LoadDesignTimeDefaults()
        End If
        ' No target is set yet here, so this call only resets the override and computes
        ' DurationSeconds; UpdateWaveAndWarnings exits early.
        Update(model.SelectedMeasurement)
    End Sub

    ''' <summary>
    ''' Flips the override and rebuilds everything, so the ion chamber wave is added back or removed
    ''' again and the button text switches between override and restore.
    ''' </summary>
    Private Sub ToggleWaveSuppression()
        _overrideWaveSuppression = Not _overrideWaveSuppression
        SetToggleWaveSuppressionButtonLabelAndTooltip()
        UpdateWaveAndWarnings()
    End Sub

    ''' <summary>
    ''' The label always describes the action the next click performs: restore while overriding,
    ''' override otherwise.
    ''' </summary>
    Private Sub SetToggleWaveSuppressionButtonLabelAndTooltip()
        If (_overrideWaveSuppression) Then
            _toggleWaveSuppressionButton.Label = ViewModelResources.WaveSuppressionRestoreButtonText
            _toggleWaveSuppressionButton.Tooltip = ViewModelResources.WaveSuppressionRestoreButtonTooltip
        Else
            _toggleWaveSuppressionButton.Label = ViewModelResources.WaveSuppressionOverrideButtonText
            _toggleWaveSuppressionButton.Tooltip = ViewModelResources.WaveSuppressionOverrideButtonTooltip
        End If
    End Sub

    ''' <summary>
    ''' Set All necerry variable in designtime
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadDesignTimeDefaults()
        ' Fills the warning fields directly, without property change notifications, so the
        ' designer shows every message area.
        _isWaveMessageVisible = True
        _isWaveSuppressionOverrideVisible = True
        _waveICWarningMessage = "Wave Warning Message"
        _isWaveICWarningVisible = True
        _prePulseEnabledWarningMessage = "PrePulse enabled Warning"
        _isPrePulseEnabledWarningVisible = True
    End Sub

    ''' <summary>
    ''' Reapplies the button text each time the target raises Loaded.
    ''' </summary>
    Private Sub WaveTargetLoaded(ByVal sender As Object, ByVal e As RoutedEventArgs)
        SetToggleWaveSuppressionButtonLabelAndTooltip()
    End Sub

    ''' <summary>
    ''' Complete update of Waves and all necessary functions, when a Profile, Measurement or Target is changed.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateWaveAndWarnings()
        ' Without a target there is nothing to render to, so the whole pass is skipped. The order
        ' of the steps matters: items must be built before rendering, and the legend follows the
        ' rendered waves.
        If Not IsExisting() Then Exit Sub
        BuildWaveItems()
        RenderWaves()
        UpdateLegend()
        UpdateWaveSuppressionAndWarning()
    End Sub

    ''' <summary>
    ''' True once a WaveTarget has been assigned.
    ''' </summary>
    Private Function IsExisting() As Boolean
        If (_waveTarget Is Nothing) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Backed by _isVisible, which starts as Collapsed; setting it raises no change notification.
    ''' </summary>
    Public Property Visibility As Visibility
        Get
            Return _isVisible
        End Get
        Set(ByVal value As Visibility)
            _isVisible = value
        End Set
    End Property


#End Region  ' Constructors


#Region "Properties"
    Public Overridable Property WaveTarget As ScrollViewerViewModel
        Get
            Return _waveTarget
        End Get
        Set(ByVal value As ScrollViewerViewModel)
            ' This view model owns the target: a replaced target is unhooked and disposed. Setting
            ' Nothing disposes the old one too. The same target set again is only unhooked, so its
            ' handler is not attached twice.
            If _waveTarget IsNot Nothing Then
                RemoveWaveTargetEventHandler()
                If _waveTarget IsNot value Then _waveTarget.Dispose()
            End If
            _waveTarget = value
            If _waveTarget IsNot Nothing Then
                AddHandler _waveTarget.Loaded, AddressOf WaveTargetLoaded
            End If
            ' Every assignment, Nothing included, triggers a full Update, which also clears any
            ' suppression override.
            Update(Me.Model.SelectedMeasurement)
        End Set
    End Property

    ''' <summary>
    ''' Detaches the Loaded handler attached in the WaveTarget setter; the WaveTarget setter and
    ''' Dispose call it.
    ''' </summary>
    Private Sub RemoveWaveTargetEventHandler()
        RemoveHandler _waveTarget.Loaded, AddressOf WaveTargetLoaded
    End Sub

    Private ReadOnly Property WaveItems() As MeasurementItemCollection
        Get
            Return _waveItems
        End Get
    End Property

    ''' <summary>
    ''' The private setter disposes the previous collection before storing the new one. It also
    ''' notifies HasWaves, although _hasWaves itself is only set in UpdateHasWaves.
    ''' </summary>
    Public Property RenderedWaves() As FormattedMeasurementItemCollectionForGraphRepresentation
        Get
            Return _renderedWaves
        End Get
        Private Set(ByVal value As FormattedMeasurementItemCollectionForGraphRepresentation)
            HandleOldRenderedWaves()
            _renderedWaves = value
            RaisePropertyChanged("RenderedWaves")
            RaisePropertyChanged(HasWavesPN)
        End Set
    End Property

    ''' <summary>
    ''' Takes the collection's SyncRoot lock so the old collection is not disposed while another
    ''' lock holder is iterating its items. The field is cleared inside the lock before disposal,
    ''' and an InvalidOperationException is only logged, so rendering continues.
    ''' </summary>
    Private Sub HandleOldRenderedWaves()
        Try
            If _renderedWaves IsNot Nothing Then
                SyncLock _renderedWaves.Items.SyncRoot
                    Dim oldRenderedWaves As FormattedMeasurementItemCollectionForGraphRepresentation = _renderedWaves
                    _renderedWaves = Nothing
                    DisposeOldRenderWaves(oldRenderedWaves)
                End SyncLock
            End If
        Catch ex As InvalidOperationException
            Log.InfoException("Exception during rendering of waves (Disposing of old rendered waves).", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Null-tolerant helper shared by the RenderedWaves setter and Dispose.
    ''' </summary>
    Private Shared Sub DisposeOldRenderWaves(ByVal oldRenderedWaves As FormattedMeasurementItemCollectionForGraphRepresentation)
        If oldRenderedWaves Is Nothing Then
            Return
        End If
        oldRenderedWaves.Dispose()
    End Sub

    ''' <summary>
    ''' The wave message area also turns visible when pre-pulse detection is enabled, even if the
    ''' measurement reports no suppression.
    ''' </summary>
    Public Property IsWaveMessageVisible() As Boolean
        Get
            Return _isWaveMessageVisible
        End Get
        Private Set(ByVal value As Boolean)
            _isWaveMessageVisible = value
            RaisePropertyChanged(IsWaveMessageVisiblePN)
        End Set
    End Property

    ''' <summary>
    ''' Shown only when the measurement's warning id equals the wave-mode-off id; see
    ''' GetWaveSuppressionOverride.
    ''' </summary>
    Public Property IsWaveSuppressionOverrideVisible As Boolean
        Get
            Return _isWaveSuppressionOverrideVisible
        End Get
        Private Set(ByVal value As Boolean)
            _isWaveSuppressionOverrideVisible = value
            RaisePropertyChanged(IsWaveSuppressionOverrideVisiblePN)
        End Set
    End Property

    Public Property WaveICWarningMessage As String
        Get
            Return _waveICWarningMessage
        End Get
        Set(ByVal value As String)
            _waveICWarningMessage = value
            RaisePropertyChanged(WaveICWarningMessagePN)
        End Set
    End Property

    Public Property IsWaveICWarningVisible As Boolean
        Get
            Return _isWaveICWarningVisible
        End Get
        Set(value As Boolean)
            _isWaveICWarningVisible = value
            RaisePropertyChanged("IsWaveICWarningVisible")
        End Set
    End Property

    Public Property PrePulseEnabledWarningMessage As String
        Get
            Return _prePulseEnabledWarningMessage
        End Get
        Set(ByVal value As String)
            _prePulseEnabledWarningMessage = value
            RaisePropertyChanged(PrePulseEnabledWarningMessagePN)
        End Set
    End Property
    Public Property IsPrePulseEnabledWarningVisible As Boolean
        Get
            Return _isPrePulseEnabledWarningVisible
        End Get
        Set(value As Boolean)
            _isPrePulseEnabledWarningVisible = value
            RaisePropertyChanged("IsPrePulseEnabledWarningVisible")
        End Set
    End Property

    Public ReadOnly Property ToggleWaveSuppressionButton() As UICommand
        Get
            Return _toggleWaveSuppressionButton
        End Get
    End Property

    Public ReadOnly Property Model As Model
        Get
            Return _model
        End Get
    End Property

    Public ReadOnly Property BandwidthFilterViewModel As Talbelia.AccuGold.ViewModel.WaveTab.BandwidthFilterViewModel
        Get
            Return _bandwidthFilterViewModel
        End Get
    End Property

    Public ReadOnly Property HasWaves As Boolean
        Get
            Return _hasWaves
        End Get
    End Property

    Private _isVisible As Visibility = Visibility.Collapsed


    ''' <summary>
    ''' Horizontal extent of the initial view port in seconds. It is 0 when there is no measurement
    ''' and NaN when the duration item holds empty data.
    ''' </summary>
    Protected Property DurationSeconds As Double
#End Region


#Region "Methods"
    ''' <summary>
    ''' The steps run in this order: the filter is made first, and the items are selected, reordered
    ''' and pruned before HasWaves is computed, so HasWaves counts the final set.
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
    ''' With no measurement in the model pair, the filter works on a new empty collection, so the
    ''' rebuild produces no wave items.
    ''' </summary>
    Private Sub SetWaveItemsFilter()
        If _wavefilter IsNot Nothing Then
            _wavefilter.Dispose()
            _wavefilter = Nothing
        End If

        If Me.Model.Pair.Measurement IsNot Nothing Then
            _wavefilter = New ObservedMeasurementItemCollectionFilterIncludeAbstractType(Me.Model.Pair.Measurement.MeasurementItemCollection)
        Else
            _wavefilter = New ObservedMeasurementItemCollectionFilterIncludeAbstractType(New MeasurementItemCollection)
        End If
    End Sub

    ''' <summary>
    ''' Items whose result is missing or whose result type is exactly ValueEmpty are dropped, so
    ''' only waves with data are rendered.
    ''' </summary>
    Private Sub SetWaveItems()
        _waveItems.Clear()
        Dim items As MeasurementItemCollection = _wavefilter.FilterInclude(_waveCategoryFilter)
        Dim validWaveItems = From i In items Where i.Result IsNot Nothing AndAlso i.Result.GetType IsNot GetType(ValueEmpty)
        _waveItems.AddOrSetRange(validWaveItems)
    End Sub

    ''' <summary>
    ''' Each present interval item is moved to index 0. Because the three moves run in sequence, a
    ''' collection holding all three ends up ordered PostMainSignalInterval, PreMainSignalInterval,
    ''' PrePulseTimeInterval, followed by the other waves in their previous order.
    ''' </summary>
    Private Sub SortWaveItemsTimeIntervalsToTheBack()
        If _waveItems.Contains( ItemTypes.PrePulseTimeInterval ) Then
            Dim e As MeasurementItem = _waveItems.Item(New MeasurementItemIdentifierTriple(ItemTypes.PrePulseTimeInterval, Sensors.Digitizer, DeviceTypes.AccuGoldDevice))
            _waveItems.Remove(e)
            _waveItems.Insert(0, e)
        End If
        If _waveItems.Contains( ItemTypes.PreMainSignalInterval ) Then
            Dim e As MeasurementItem = _waveItems.Item(New MeasurementItemIdentifierTriple(ItemTypes.PreMainSignalInterval, Sensors.Digitizer, DeviceTypes.AccuGoldDevice))
            _waveItems.Remove(e)
            _waveItems.Insert(0, e)
        End If
        If _waveItems.Contains( ItemTypes.PostMainSignalInterval ) Then
            Dim e As MeasurementItem = _waveItems.Item(New MeasurementItemIdentifierTriple(ItemTypes.PostMainSignalInterval, Sensors.Digitizer, DeviceTypes.AccuGoldDevice))
            _waveItems.Remove(e)
            _waveItems.Insert(0, e)
        End If

    End Sub

    ''' <summary>
    ''' HasWaves is True when at least one wave item is left after the ion chamber wave has been
    ''' pruned.
    ''' </summary>
    Private Sub UpdateHasWaves()
        If _waveItems IsNot Nothing Then
            _hasWaves = (WaveItems.Count > 0)
        Else
            _hasWaves = False
        End If
        RaisePropertyChanged(HasWavesPN)
    End Sub

    ''' <summary>
    ''' Remove the Ion Chamber from the Wave
    ''' </summary>
    Private Sub RemoveIonChamberFromWaveIfNecessary()
        ' The wave is removed only when the measurement reports suppression and the user has not
        ' overridden it. Suppression with override keeps it, and no suppression keeps it too.
        If _overrideWaveSuppression OrElse Not GetWaveSuppressionFromMeasurement() Then
            'in override mode the Ion Chamber Wave is not removed from WaveItems
            Return
        End If

        ' A measurement without an ion chamber wave leaves the items unchanged.
        If Not WaveItems.Contains(_ionChamberWaveTriple) Then Return
        Dim ionChamberWave As MeasurementItem = WaveItems.Item(_ionChamberWaveTriple)
        WaveItems.Remove(ionChamberWave)
    End Sub

    Private Sub RenderWaves()
        LogRenderMode()

        'Create Formats
        Dim formats As New FormatCollectionForGraphRepresentations( _
            StandardFormatFactory.StandardFormats)

        ' Formats use the UI culture of the calling thread.
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentUICulture

        'Create rendered Waves
        CreateRenderedWaves(formats, culture)

        ' The view port first spans 0 to DurationSeconds horizontally. Measurements that are not
        ' completed keep this span and are not explicitly rendered here.
        WaveTarget.GraphTransforms.SetViewPort(0, DurationSeconds, 0, 1000000000)

        ' Only a completed selected measurement gets the main-signal view port and an explicit
        ' BeginRender.
        If (Me.Model.SelectedMeasurement IsNot Nothing AndAlso Me.Model.SelectedMeasurement.MeasurementState = MeasurementState.Completed) Then
            SetViewPortToMainSignal()
            WaveTarget.BeginRender()
        End If
    End Sub

    ''' <summary>
    ''' Pads the total duration by 10% on each side. For example, a total duration of 10 s gives a
    ''' view port from -1 to 11 s.
    ''' </summary>
    Protected Sub SetViewPortToMainSignal()
        Dim min As Double = 0
        Dim max As Double = GetTotalDuration()
        min -= 0.1 * max
        max += 0.1 * max
        WaveTarget.GraphTransforms.SetViewPort(min, max, 0, 1000000000)
    End Sub

    ''' <summary>
    ''' Reads the first TotalDuration item of the selected measurement and casts its result to a
    ''' double. Without one, it falls back to DurationSeconds. Callers must make sure
    ''' SelectedMeasurement is not Nothing.
    ''' </summary>
    Private Function GetTotalDuration() As Double
        Dim totalDuration As MeasurementItem = Me.Model.SelectedMeasurement.MeasurementItemCollection.Items(ItemTypes.TotalDuration).FirstOrDefault
        If (totalDuration IsNot Nothing) Then
            Return DirectCast(DirectCast(totalDuration.Result, ValueOfDouble).Data, Double)
        End If
        Return DurationSeconds
    End Function

    Private Sub LogRenderMode()
        ' The static counter keeps its value across calls. It becomes 1 once the render mode has
        ' been logged on a loaded target; until then the tier is logged again on every render.
        Static counter As Integer = 0
        If (counter = 0) Then
            If (WaveTarget IsNot Nothing AndAlso WaveTarget.IsLoaded) Then
                Log.Debug("Original Render Moder: " & GetRenderMode.ToString)
                counter += 1
            End If
            LogRenderTier()
        End If
    End Sub

    Private Shared Sub LogRenderTier()
        'The DirectX type that the RenderCapability.Tier property reports depends on the RenderMode setting.
        'The first two digits of the DirectX version (9.0, 9.1) are encoded in the high word of Tier, 
        'and the next two digits of the DirectX version are encoded in the low word of Tier.
        'http://msdn.microsoft.com/en-us/library/accessibility/system.windows.media.rendercapability.tier(v=vs.110).aspx
        Dim tier As Integer = RenderCapability.Tier
        Log.Debug("Render Tier: " & tier)
        ' Keeps only the high word. For example, a Tier of 131072 (0x20000) shifted right by 16
        ' gives 2.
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

    Private Function GetRenderMode() As System.Windows.Interop.RenderMode
        ' Takes the window source hosting the target and reads the render mode from its
        ' composition target; LogRenderMode calls this only after the target is loaded.
        Dim hwndSource = TryCast(PresentationSource.FromVisual(WaveTarget), System.Windows.Interop.HwndSource)
        Return hwndSource.CompositionTarget.RenderMode
    End Function

    Private Sub CreateRenderedWaves(ByVal formats As FormatCollection, ByVal culture As CultureInfo)
        'local fields are needed in order to prevent Error
        'Error: System.Runtime.InteropServices.SEHException in PresentationCore.dll
        Dim renderedWaves As New ObservableCollectionOfGraphRenderable
        ' The formatted collection receives the wave items, the target and the renderable list,
        ' and its GlobalViewPortData drives the grid lines added below.
        Dim measurementItemCollectionForGraphRepresentation _
            = New FormattedMeasurementItemCollectionForGraphRepresentation(formats, WaveItems, culture, WaveTarget, renderedWaves)
        ' Three grid renderables are added next to the waves: vertical lines, horizontal lines
        ' scaled in gray per second, and a black zero line.
        renderedWaves.AddRange(New List(Of Rendering.IGraphRenderable) From { _
                New Rendering.WaveGridVerticalLines(New Formats.SpecialFormats.GridPathFormat, measurementItemCollectionForGraphRepresentation.GlobalViewPortData), _
                New Rendering.WaveGridHorizontalLines(New Formats.SpecialFormats.GridPathFormat, measurementItemCollectionForGraphRepresentation.GlobalViewPortData, Units.StandardUnits.GrayPerSecond), _
                New Rendering.WaveGridZeroLine(New Formats.SpecialFormats.GridPathFormat With {.StrokeColor = Brushes.Black}, measurementItemCollectionForGraphRepresentation.GlobalViewPortData)})
        ' Assigning through the property, not the field, disposes the previous collection and
        ' notifies bindings.
        RenderedWaves = measurementItemCollectionForGraphRepresentation
    End Sub

    ''' <summary>
    ''' Empty hook for derived classes. It runs after the waves are rendered and before the warnings
    ''' are updated.
    ''' </summary>
    Protected Overridable Sub UpdateLegend()
    End Sub

    Private Sub UpdateWaveSuppressionAndWarning()
        ' Without a selected measurement, only the wave message flag and the IC warning text are
        ' cleared.
        If (Me.Model.IsMeasurementSelected) Then
            UpdateWaveSuppressionAndWarningFromMeasurement()
        Else
            ResetWaveSuppressionAndWarning()
        End If
    End Sub

    Private Sub UpdateWaveSuppressionAndWarningFromMeasurement()
        ' The override button and the IC warning are shown only while the measurement reports
        ' suppression; otherwise both are hidden and the message is emptied.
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

        ' Runs last, so an enabled pre-pulse detection can turn the wave message back on after the
        ' suppression step hid it.
        UpdatePrePulseEnabledWarning()
    End Sub

    ''' <summary>
    ''' The pre-pulse warning text always comes from the PrePulseWaveMessageWarning resource; when
    ''' detection is off, only its visibility is cleared.
    ''' </summary>
    Private Sub UpdatePrePulseEnabledWarning()
        ' if waves are displayed for PrePulse measurement a warning is always diplayed because 
        ' it can not be specified whether the ion chamber was OpenI for an existing Pre Pulse Type 
        ' that this problem can be solved the Pre Pulse should not use a (placebo) pre pulse type
        If TryGetPrePulseDetectionEnabled() Then
            IsWaveMessageVisible = True
            IsPrePulseEnabledWarningVisible = True
            Dim text As String = ViewModelResources.PrePulseWaveMessageWarning
            PrePulseEnabledWarningMessage = text
        Else
            IsPrePulseEnabledWarningVisible = False
        End If
    End Sub

    ''' <summary>
    ''' Any exception from the lookup is treated as no suppression.
    ''' </summary>
    Private Function GetWaveSuppressionFromMeasurement() As Boolean
        Try
            Return TryGetWaveSuppressionFromMeasurement()
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True only when the warning id matches the wave-mode-off id; a failed lookup yields False.
    ''' </summary>
    Private Function GetWaveSuppressionOverride() As Boolean
        Try
            Return (TryGetWaveWarningMessageIdFromMeasurement() = "IchWaveMessageWaveModeOff")
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Resolves the measurement's warning id to resource text; any failure yields an empty message.
    ''' </summary>
    Private Function GetWaveWarningMessage() As String
        Try
            Return TryGetWarningTextFromRessources(TryGetWaveWarningMessageIdFromMeasurement)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Looks the id up in the view model resource manager. If the lookup throws, the default IC
    ''' message text is returned instead.
    ''' </summary>
    Private Shared Function TryGetWarningTextFromRessources(ByVal warningId As String)
        Try
            Return ViewModelResources.ResourceManager.GetString(warningId)
        Catch ex As Exception
            Return ViewModelResources.IchWaveMessageDefault
        End Try
    End Function

    ''' <summary>
    ''' Only the message flag and its text are reset here; the other visibility flags keep their
    ''' values.
    ''' </summary>
    Private Sub ResetWaveSuppressionAndWarning()
        IsWaveMessageVisible = False
        WaveICWarningMessage = String.Empty
    End Sub
#End Region ' Methods


#Region "EventHandler"
    ''' <summary>
    ''' Update Waves and corresponding warnings if the profile changes.
    ''' </summary>
    Private Sub ModelProfileChanged(ByVal sender As Object, ByVal e As ViewingProfileEventArgs) Handles _model.ProfileChanged
        ' A profile change rebuilds the waves but keeps the current suppression override and
        ' duration.
        UpdateWaveAndWarnings()
    End Sub

    Private Sub ModelSelectedMeasurementStateChanged(ByVal sender As Object, ByVal e As SingleMeasurementEventArgs) Handles _model.SelectedMeasurementStateChanged
        ' Only the transition to Completed triggers an update, which resets the override and
        ' switches the view port to the padded main signal range.
        If (e.Measurement.MeasurementState = MeasurementState.Completed) Then
            Update(e.Measurement)
        End If
    End Sub

    ''' <summary>
    ''' The override is cleared and the duration recomputed before rebuilding, because RenderWaves
    ''' uses DurationSeconds.
    ''' </summary>
    Private Sub Update(ByVal measurement As SingleMeasurement)
        ResetWaveSuppressionOverride()
        UpdateWaveDuration(measurement)
        UpdateWaveAndWarnings()
    End Sub

    Private Sub ResetWaveSuppressionOverride()
        _overrideWaveSuppression = False
        SetToggleWaveSuppressionButtonLabelAndTooltip()
    End Sub

    ''' <summary>
    ''' Update Waves and the Command Bar, if the SelectedMeasurement in the Model has changed.
    ''' </summary>
    Protected Overridable Sub ModelSelectedMeasurementChanged(ByVal sender As Object, ByVal e As SingleMeasurementEventArgs) Handles _model.SelectedMeasurementChanged
        ' The measurement may be Nothing here. Update copes with that: the duration becomes 0 and
        ' the filter sees an empty collection.
        Update(e.Measurement)
        If e.Measurement Is Nothing Then
            RenewBitmapCacheOnTarget()
        End If
    End Sub

    ''' <summary>
    ''' Replaces an existing BitmapCache with a new instance so the target does not keep showing the
    ''' cached image of the previous graph; other cache modes, or none, are left alone.
    ''' </summary>
    Private Sub RenewBitmapCacheOnTarget()
        If WaveTarget Is Nothing Then Return
        If WaveTarget.CacheMode Is Nothing Then Return
        If WaveTarget.CacheMode.GetType IsNot GetType(BitmapCache) Then Return
        WaveTarget.CacheMode = New BitmapCache
    End Sub

#End Region ' EventHandler


#Region "Helper"
    Private Sub UpdateWaveDuration(ByVal measurement As SingleMeasurement)
        If measurement IsNot Nothing Then
            DurationSeconds = GetDurationSeconds(measurement)
        Else
            DurationSeconds = 0
        End If
    End Sub

    Private Shared Function GetDurationSeconds(ByVal measurement As SingleMeasurement) As Double
        ' TotalDuration is preferred when present; otherwise Duration is used. If neither item
        ' exists, the result is 0.
        Dim duration As Boolean = measurement.MeasurementItemCollection.Contains(DurationTriple)
        Dim totalDuration As Boolean = measurement.MeasurementItemCollection.Contains(TotalDurationTriple)
        Dim idTriple As MeasurementItemIdentifierTriple
        If Not totalDuration Then
            idTriple = DurationTriple
        Else
            idTriple = TotalDurationTriple
        End If
        If duration OrElse totalDuration Then
            Dim data As Object = measurement.MeasurementItemCollection.Item(idTriple).Result.Data
            ' Empty or missing data gives NaN; any other data is converted with CDbl.
            If String.IsNullOrEmpty(CStr(data)) Then
                Return Double.NaN
            Else
                Return CDbl(data)
            End If
        End If
        Return 0
    End Function

#End Region


#Region "IDisposable Support"
    ''' <summary>
    ''' Setting the WithEvents field to Nothing detaches the Handles handlers for the model events.
    ''' The target, filter, items and rendered waves owned by this instance are disposed only on the
    ''' first call with disposing True.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not _disposedValue Then
            If disposing Then
                _model = Nothing
                If _waveTarget IsNot Nothing Then
                    RemoveWaveTargetEventHandler()
                    _waveTarget.Dispose()
                End If
                If _wavefilter IsNot Nothing Then
                    _wavefilter.Dispose()
                End If
                If _waveItems IsNot Nothing Then
                    _waveItems.Clear()
                    _waveItems.Dispose()
                End If
                Dim oldRenderedWaves As FormattedMeasurementItemCollectionForGraphRepresentation = _renderedWaves
                _renderedWaves = Nothing
                DisposeOldRenderWaves(oldRenderedWaves)
            End If
        End If
        _disposedValue = True
    End Sub

    ''' <summary>
    ''' Releases managed resources and tells the garbage collector that no finalization is needed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region  ' IDisposable Support

End Class
