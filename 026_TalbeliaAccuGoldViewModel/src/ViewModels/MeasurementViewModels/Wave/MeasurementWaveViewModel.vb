' Drives the wave graph of the selected measurement: it follows the mouse over the wave target to
' place a cursor, and it shows the time and each wave's value at the cursor's X plus value
' readouts at its Y. It also offers zoom, reset, region-of-interest (ROI) and view-to-ROI
' commands, and a command that asks, by message, for a measurement cut between two times.
' Measurement selection and display-language changes arrive through the messenger; a language
' change rebuilds the header and every command. Cursor updates depend on the mouse handler that
' the WaveTarget setter attaches, so nothing tracks until a target is assigned. Zoom and ROI
' commands stay disabled while the full-resolution download overlay is visible or there are no
' waves.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel.GraphCacheManagement
Imports Talbelia.AccuGold.ViewModel.Header
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.Devices.Digitizer.PostProcessing
Imports Talbelia.Devices.Yukon

Namespace ViewModels.MeasurementViewModels.Wave
	Public Class MeasurementWaveViewModel
		Inherits WaveViewModelBase

		''' <summary>
		''' Built in the constructor and fed by UpdateWaveAndWarningsInternal; its IsOverlayVisible
		''' gates zoom, ROI and cursor visibility.
		''' </summary>
		Private ReadOnly _downloadFullResolutionWaveViewModel As DownloadFullResolutionWaveViewModel
		Private _yCursorPosition As Single
		Private _xCursorPosition As Single
		Private _yCursorValues As New ObjectModel.Collection(Of MeasurementItem)
		''' <summary>
		''' NaN marks that no Y reading has been taken yet, so the first mouse move always fills
		''' YCursorValues.
		''' </summary>
		Private _oldMouseYValue As Double = Double.NaN
		Private _isWaveCursorVisible As Boolean
		Private _waveValuesForCurrentXPosition As ObjectModel.Collection(Of MeasurementItemAndColor)
		''' <summary>
		''' One item reused for the whole lifetime; SetCursorTime overwrites its result in place, so
		''' bindings keep the same object.
		''' </summary>
		Private ReadOnly _cursorTime As New MeasurementItem(New ValueOfDouble(0.0, 3, StandardUnits.Second), New MeasurementItemIdentifierTriple(StandardItemTypes.TimePoint, StandardSensorTypes.EmptySensor, MeasurementDevice.Empty().DeviceType))
		Private _roiBehavior As RoiBehavior
		Private _measurement As SingleMeasurement
		Private _virtualMeasurementCommandTooltip As String
		Private _zoomInUICommand As UICommand
		Private _zoomOutUICommand As UICommand
		Private _resetViewUICommand As UICommand
		Private _setAutoRoiUICommand As UICommand
		Private _setViewToRoiUICommand As UICommand
		Private _extractVirtualMeasurementCommand As RelayCommand(Of List(Of Object))
		''' <summary>
		''' Replaced on every InitCommands call, including after a display-language change.
		''' </summary>
		Private _commands As List(Of ViewModelBase)

		Public ReadOnly Property Commands As List(Of ViewModelBase)
			Get
				Return _commands
			End Get
		End Property

		Public ReadOnly Property ZoomInUICommand As UICommand
			Get
				Return _zoomInUICommand
			End Get
		End Property

		Public ReadOnly Property ZoomOutUICommand As UICommand
			Get
				Return _zoomOutUICommand
			End Get
		End Property

		Public ReadOnly Property ResetViewUICommand As UICommand
			Get
				Return _resetViewUICommand
			End Get
		End Property

		Public ReadOnly Property SetAutoRoiUICommand As UICommand
			Get
				Return _setAutoRoiUICommand
			End Get
		End Property

		Public ReadOnly Property SetViewToRoiUICommand As UICommand
			Get
				Return _setViewToRoiUICommand
			End Get
		End Property

		Public ReadOnly Property ExtractVirtualMeasurementCommand As RelayCommand(Of List(Of Object))
			Get
				Return _extractVirtualMeasurementCommand
			End Get
		End Property

		Public ReadOnly Property DownloadFullResolutionWaveViewModel As DownloadFullResolutionWaveViewModel
			Get
				Return _downloadFullResolutionWaveViewModel
			End Get
		End Property

		''' <summary>
		''' The handler is removed from the old target before replacing it, so a replaced target no
		''' longer moves the cursor and repeated assignments do not stack handlers.
		''' </summary>
		Public Overrides Property WaveTarget As ScrollViewerViewModel
			Get
				Return MyBase.WaveTarget
			End Get
			Set(value As ScrollViewerViewModel)
				If MyBase.WaveTarget IsNot Nothing Then
					RemoveHandler MyBase.WaveTarget.MouseMove, AddressOf WaveTargetMouseMove
				End If

				MyBase.WaveTarget = value

				If value IsNot Nothing Then
					AddHandler MyBase.WaveTarget.MouseMove, AddressOf WaveTargetMouseMove
				End If
			End Set
		End Property

		Public Property VirtualMeasurementButtonTooltip As String
			Get
				Return _virtualMeasurementCommandTooltip
			End Get
			Private Set
				_virtualMeasurementCommandTooltip = Value
				RaisePropertyChanged(NameOf(VirtualMeasurementButtonTooltip))
			End Set
		End Property

		Public Property YCursorPosition As Single
			Get
				Return _yCursorPosition
			End Get
			Set
				_yCursorPosition = Value
				RaisePropertyChanged(NameOf(YCursorPosition))
			End Set
		End Property

		Public Property XCursorPosition As Single
			Get
				Return _xCursorPosition
			End Get
			Set
				_xCursorPosition = Value
				RaisePropertyChanged(NameOf(XCursorPosition))
			End Set
		End Property

		''' <summary>
		''' Nothing until SetWaveValuesForCurrentXPosition first runs; the field is only ever
		''' assigned an ObservableCollection, which makes the cast hold.
		''' </summary>
		Public ReadOnly Property WaveValuesForCurrentXPosition As ObjectModel.ObservableCollection(Of MeasurementItemAndColor)
			Get
				Return DirectCast(_waveValuesForCurrentXPosition, ObjectModel.ObservableCollection(Of MeasurementItemAndColor))
			End Get
		End Property

		''' <summary>
		''' The first call creates the collection; later calls merge into that same instance, so a
		''' bound view keeps its collection instead of rebinding on every mouse move.
		''' </summary>
		Private Sub SetWaveValuesForCurrentXPosition(value As List(Of MeasurementItemAndColor))
			If _waveValuesForCurrentXPosition Is Nothing Then
				_waveValuesForCurrentXPosition = New ObjectModel.ObservableCollection(Of MeasurementItemAndColor)(value)
			Else
				CursorLegendItemsMerger.Merge(DirectCast(_waveValuesForCurrentXPosition, ObjectModel.ObservableCollection(Of MeasurementItemAndColor)), value)
			End If

			RaisePropertyChanged(NameOf(WaveValuesForCurrentXPosition))
		End Sub

		Public Property YCursorValues As ObjectModel.Collection(Of MeasurementItem)
			Get
				Return _yCursorValues
			End Get
			Private Set
				_yCursorValues = Value
				RaisePropertyChanged(NameOf(YCursorValues))
			End Set
		End Property

		Public Property IsWaveCursorVisible As Boolean
			Get
				' HasWaves is ANDed in, so the cursor stays hidden without waves even if the flag
				' was set earlier.
				Return _isWaveCursorVisible AndAlso HasWaves
			End Get
			Private Set
				_isWaveCursorVisible = Value
				RaisePropertyChanged(NameOf(IsWaveCursorVisible))
			End Set
		End Property

		Public ReadOnly Property CursorTime As MeasurementItem
			Get
				Return _cursorTime
			End Get
		End Property

		Public Property RoiBehavior As RoiBehavior
			Get
				Return _roiBehavior
			End Get
			Set
				_roiBehavior = Value
			End Set
		End Property

		Public ReadOnly Property Measurement As SingleMeasurement
			Get
				Return _measurement
			End Get
		End Property

		''' <summary>
		''' In design mode neither messaging nor commands are set up, so the command properties and
		''' Commands stay Nothing there.
		''' </summary>
		Public Sub New(bandwidthFilterViewModel As BandwidthFilterViewModel, autoProfile As AutoProfile, appSettings As SettingsWrapper)
			MyBase.New(bandwidthFilterViewModel, autoProfile)
			_downloadFullResolutionWaveViewModel = New DownloadFullResolutionWaveViewModel(appSettings)
			If Not IsInDesignMode Then
				InitMessaging()
				InitCommands()
			End If
		End Sub

		''' <summary>
		''' Hands each wave update to the download view model so it can judge whether a
		''' full-resolution download applies.
		''' </summary>
		Protected Overrides Sub UpdateWaveAndWarningsInternal(hasWaves As Boolean, waveItems As MeasurementItemCollection, measurement As SingleMeasurement)
			DownloadFullResolutionWaveViewModel.Update(hasWaves, waveItems, measurement)
		End Sub

		Private Sub InitMessaging()
			Messenger.Default.Register(Of SelectedMeasurementChangedMessage)(Me, AddressOf OnSelectedMeasurementChanged)
			' Commands are rebuilt because their tooltips come from resources; raising a change
			' for the empty name tells bindings that every property changed, so they pick up the
			' new command instances.
			MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, Sub(msg)
				Header = New MeasurementHeader(_measurement)
				InitCommands()
				RaisePropertyChanged("")
			End Sub)
		End Sub

		''' <summary>
		''' The cursor is hidden on a new selection and reappears on the next mouse move over the
		''' target.
		''' </summary>
		Private Sub OnSelectedMeasurementChanged(message As SelectedMeasurementChangedMessage)
			IsWaveCursorVisible = False
			_measurement = message.Content
			RaisePropertyChanged(NameOf(Measurement))
			Header = New MeasurementHeader(_measurement)
		End Sub

		Private Sub InitCommands()
			' Zoom in, zoom out and reset share CanZoom, so they enable and disable together.
			Dim setZoomInCommand = New TrackingRelayCommand(AddressOf OnZoomIn, Function() CanZoom(), NameOf(MeasurementWaveViewModel), "ZoomIn")
			_zoomInUICommand = New UICommand(setZoomInCommand, "", My.Resources.ViewModelResources.Command_Wave_ZoomIn_Tooltip, True)
			Dim setZoomOutCommand = New TrackingRelayCommand(AddressOf OnZoomOut, Function() CanZoom(), NameOf(MeasurementWaveViewModel), "ZoomOut")
			_zoomOutUICommand = New UICommand(setZoomOutCommand, "", My.Resources.ViewModelResources.Command_Wave_ZoomOut_Tooltip, True)
			Dim setResetViewCommand = New TrackingRelayCommand(AddressOf OnResetView, Function() CanZoom(), NameOf(MeasurementWaveViewModel), "ZoomReset")
			_resetViewUICommand = New UICommand(setResetViewCommand, "", My.Resources.ViewModelResources.Command_Wave_ZoomReset_Tooltip, True)
			Dim autoROIWaveCommand = New TrackingRelayCommand(AddressOf OnSetRoiToLast15Percent, Function() CanSetRoi(), NameOf(MeasurementWaveViewModel), "SetRoiToLast15Percent")
			_setAutoRoiUICommand = New UICommand(autoROIWaveCommand, "", My.Resources.ViewModelResources.Command_Wave_SetAutoRoi_Tooltip, True)
			Dim zoomToROICommand = New TrackingRelayCommand(AddressOf OnSetViewToRoi, Function() CanSetViewToRoi(), NameOf(MeasurementWaveViewModel), "ZoomToRoi")
			_setViewToRoiUICommand = New UICommand(zoomToROICommand, "", My.Resources.ViewModelResources.CommandTooltipSetViewToRoi, True)
			_extractVirtualMeasurementCommand = New TrackingRelayCommand(Of List(Of Object))(AddressOf OnExtractVirtualMeasurement, AddressOf CanExecuteVirtualMeasurement, NameOf(MeasurementWaveViewModel), "ExtractMeasurement")

			' The toolbar list wraps the same command instances as the individual properties, so
			' both share execution and CanExecute; the export and copy commands come from the base
			' class.
			_commands = New List(Of ViewModelBase) From {
				New ExportWaveToExcelUICommand(Me.ExportWaveToExcelUICommand.Command),
				New CopyWaveToClipboardUICommand(Me.CopyWaveToClipboardUICommand.Command),
				New ResetWaveViewUICommand(setResetViewCommand),
				New ZoomInWaveViewUICommand(setZoomInCommand),
				New ZoomOutWaveViewUICommand(setZoomOutCommand),
				New SetAutoRoiWaveViewUICommand(autoROIWaveCommand)
			}
		End Sub

		Private Sub OnZoomIn()
			If RenderedWaves Is Nothing Then Return
			' Only the second factor differs between zoom in (1.1) and zoom out (0.8); since 1.1 ×
			' 0.8 = 0.88, one zoom in followed by one zoom out does not return to the starting
			' scale.
			WaveTarget.GraphTransforms.ZoomCentered(1.0, 1.1)
		End Sub

		Private Sub OnZoomOut()
			If RenderedWaves Is Nothing Then Return
			WaveTarget.GraphTransforms.ZoomCentered(1.0, 0.8)
		End Sub

		Private Sub OnResetView()
			If RenderedWaves Is Nothing Then Return
			SetViewportToMainSignal()
		End Sub

		Private Function CanZoom() As Boolean
			' Same rule as CanSetRoi: no waves or a visible overlay disables the command.
			If DownloadFullResolutionWaveViewModel.IsOverlayVisible Then Return False
			Return HasWaves
		End Function

		''' <summary>
		''' The old ROI is cleared before the new one is set, then the viewport is moved so the new
		''' ROI is in view.
		''' </summary>
		Private Sub OnSetRoiToLast15Percent()
			If RenderedWaves Is Nothing Then Return
			Dim startPoint As Point = GetLast15PercentStartPoint()
			Dim stopPoint As Point = GetSignalEndPointMinus5Ms()
			RoiBehavior.ClearRoiCommand.Execute(Me)
			RoiBehavior.SetRoiCommand.Execute(New Tuple(Of Point, Point)(startPoint, stopPoint))
			SetViewPortToLast15Percent()
		End Sub

		Private Function GetLast15PercentStartPoint() As Point
			Dim measurement As SingleMeasurement = WaveTarget.CurrentMeasurement
			' The end of the first 85% of the signal is the start of the last 15%; the time is
			' converted to a pixel X because the ROI commands take points, with Y unused at 0.
			Dim time = New SignalTimeEvaluator(measurement).GetSignalFirstXPercentEndTime(0.85)
			Return New Point(WaveTarget.ConvertTimeToDeviceIndependentPixel(time), 0)
		End Function

		Private Function GetSignalEndPointMinus5Ms() As Point
			Dim measurement As SingleMeasurement = WaveTarget.CurrentMeasurement
			' Times are in seconds, so 0.005 places the ROI end 5 ms before the stop trigger.
			Dim time = New SignalTimeEvaluator(measurement).GetSignalStopTriggerTime() - 0.005
			Return New Point(WaveTarget.ConvertTimeToDeviceIndependentPixel(time), 0)
		End Function

		''' <summary>
		''' The view runs from half the duration to 5% past its end; for a 2 s duration that is 1.0
		''' s to 2.1 s, with the Y range fixed at 0 to 1e9.
		''' </summary>
		Private Sub SetViewPortToLast15Percent()
			Dim duration = GetDuration()
			Dim portStartTime As Double = duration * 0.5
			Dim portEndTime As Double = duration + duration * 0.05
			WaveTarget.GraphTransforms.SetViewPort(portStartTime, portEndTime, 0, 1000000000)
		End Sub

		''' <summary>
		''' The ROI is padded by 10% of its width on each side; an ROI of 1.0–1.2 s (0.2 s wide)
		''' gives a view of 0.98–1.22 s.
		''' </summary>
		Private Sub OnSetViewToRoi()
			If CanSetViewToRoi() Then
				Dim roiDuration As Double = _roiBehavior.RoiEndTime - _roiBehavior.RoiStartTime

				Dim portStartTime As Double = _roiBehavior.RoiStartTime - roiDuration * 0.1
				Dim portEndTime As Double = _roiBehavior.RoiEndTime + roiDuration * 0.1

				WaveTarget.GraphTransforms.SetViewPort(portStartTime, portEndTime, 0, 1000000000)

			End If
		End Sub

		Private Function CanSetViewToRoi() As Boolean
			' A zero-width ROI is refused, because the padding would be zero and the viewport
			' would collapse to a single time.
			If _roiBehavior IsNot Nothing AndAlso _roiBehavior.IsRoiPortSet AndAlso _roiBehavior.RoiEndTime <> _roiBehavior.RoiStartTime Then Return True

			Return False
		End Function

		Private Function CanSetRoi() As Boolean
			If DownloadFullResolutionWaveViewModel.IsOverlayVisible Then Return False
			Return HasWaves
		End Function

		''' <summary>
		''' The overlay only hides the cursor; positions and readouts are still updated on every
		''' move.
		''' </summary>
		Private Sub WaveTargetMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
			Dim mousePosition As Point = e.GetPosition(WaveTarget)
			If DownloadFullResolutionWaveViewModel.IsOverlayVisible Then
				IsWaveCursorVisible = False
			Else
				IsWaveCursorVisible = HasWaves
			End If
			UpdateCursorPosition(mousePosition)
			UpdateYCursorValues(mousePosition.Y)
			UpdateWaveValuesAtXCursor(mousePosition.X)
		End Sub

		Private Sub UpdateCursorPosition(pos As Point)
			YCursorPosition = CSng(pos.Y)
			XCursorPosition = CSng(pos.X)
		End Sub

		Private Sub UpdateYCursorValues(mouseY As Double)
			' With waves present, the readouts start at the first reading and then follow moves of
			' more than 1 DIP.
			If RenderedWaves IsNot Nothing AndAlso (Double.IsNaN(_oldMouseYValue) OrElse
					Math.Abs(mouseY - _oldMouseYValue) > 1) Then
				YCursorValues = RenderedWaves.GetValuesByMouseYDip(mouseY, 4)
				_oldMouseYValue = mouseY
			End If
		End Sub

		Private Sub UpdateWaveValuesAtXCursor(mouseX As Double)
			If RenderedWaves Is Nothing Then Return
			' The pixel X is turned into a time from the global viewport and the target's current
			' width, so the result follows zoom and resizing.
			Dim time = New DipNormalizer(RenderedWaves.GlobalViewPortData).GetTimePoint(mouseX, WaveTarget.ActualWidth)
			SetCursorTime(time)
			SetWaveValues(time)
		End Sub

		Private Sub SetCursorTime(time As Double)
			CursorTime.Result.SetData(time)
			RaisePropertyChanged(NameOf(CursorTime))
		End Sub

		Protected Overrides Sub UpdateLegend()
			MyBase.UpdateLegend()
			' The legend is rebuilt right after the base update, so colored entries exist before
			' the mouse first moves.
			SetWaveValues(Double.MinValue) 'The cursor is not inside the beam, so no values are shown.
		End Sub

		''' <summary>
		''' One entry is built per rendered item in rendering order; the merge in
		''' SetWaveValuesForCurrentXPosition then updates the bound list.
		''' </summary>
		Private Sub SetWaveValues(time As Double)
			If RenderedWaves Is Nothing Then Return

			Dim itemsAndColors = New List(Of MeasurementItemAndColor)()
			Dim allValuesAtCurrentTime = RenderedWaves.GetValuesByTime(time)

			For Each renderedItem In RenderedWaves.Items
				AddItemAndColor(renderedItem, allValuesAtCurrentTime, itemsAndColors)
			Next

			SetWaveValuesForCurrentXPosition(itemsAndColors)
		End Sub

		''' <summary>
		''' Only items formatted as waves get an entry; a result value is attached only when the
		''' values at this time contain the item's identifier, otherwise the entry keeps its color
		''' with no result.
		''' </summary>
		Private Shared Sub AddItemAndColor(currentItem As IGraphRenderable, waveValues As MeasurementItemCollection, collection As List(Of MeasurementItemAndColor))
			Dim formattedRenderingItem = TryCast(currentItem, FormattedMeasurementItemForGraphRepresentation)
			Dim measurementItemAndColor As MeasurementItemAndColor = Nothing
			If formattedRenderingItem IsNot Nothing Then

				Dim waveFormat = TryCast(formattedRenderingItem.Format, FormatForValueOfWave)

				If waveFormat IsNot Nothing Then
					measurementItemAndColor = New MeasurementItemAndColor() With {
						.Color = waveFormat.StrokeColor,
						.WaveMeasurementItem = formattedRenderingItem.Item,
						.WaveGraphRenderable = currentItem
					}
				End If

				If waveValues.Contains(formattedRenderingItem.Item.IdentifierTriple) And measurementItemAndColor IsNot Nothing Then
					Dim triple = waveValues.Item(formattedRenderingItem.Item.IdentifierTriple)
					measurementItemAndColor.ResultMeasurementItem = triple
				End If

				If measurementItemAndColor IsNot Nothing Then collection.Add(measurementItemAndColor)
			End If
		End Sub

		''' <summary>
		''' The extraction request is sent before the navigation message, so it is already
		''' dispatched when the main measurement view is shown.
		''' </summary>
		Private Shared Sub OnExtractVirtualMeasurement(parameters As List(Of Object))
			Dim timeRange = GetTimeRange(parameters)

			Messenger.Default.Send(New ExtractMeasurementByStartAndEndTimeMessage(timeRange))
			Messenger.Default.Send(New ChangeToMeasurementMainViewMessage())
		End Sub

		''' <summary>
		''' Exactly two parameters are read as start and end seconds; with any other count both stay
		''' NaN, while a string that fails to parse becomes 0 because Double.TryParse writes 0 on
		''' failure.
		''' </summary>
		Private Shared Function GetTimeRange(parameters As List(Of Object)) As Tuple(Of Double, Double)
			Dim startTime As Double = Double.NaN
			Dim endTime As Double = Double.NaN
			If parameters IsNot Nothing AndAlso parameters.Count = 2 Then
				Double.TryParse(CStr(parameters(0)), startTime)
				Double.TryParse(CStr(parameters(1)), endTime)
			End If
			Return New Tuple(Of Double, Double)(startTime, endTime)
		End Function

		''' <summary>
		''' CanExecute also sets the button tooltip, so the tooltip shows why the command is
		''' disabled: combo mode is checked first, then the ROI length.
		''' </summary>
		Private Function CanExecuteVirtualMeasurement(parameters As List(Of Object)) As Boolean
			Dim isComboModeEnabled = TryGetIsComboModeEnabled()
			Dim timeRange As Tuple(Of Double, Double) = GetTimeRange(parameters)

			If isComboModeEnabled Then
				VirtualMeasurementButtonTooltip = My.Resources.ViewModelResources.WaveRoiExtractionButton_TooltipComboModeWarning
				Return False
			End If

			' A NaN time gives a NaN duration, and NaN > 0.3 is False, so missing parameters
			' disable the command; 1.0000 to 1.0005 s gives 0.5 ms and enables it.
			Dim durationMs = (timeRange.Item2 - timeRange.Item1) * 1000

			If (durationMs > 0.3) Then
				VirtualMeasurementButtonTooltip = My.Resources.ViewModelResources.WaveRoiExtractionButton_Tooltip
				Return True
			Else
				' The warning tooltip is filled in with the 0.3 ms minimum, formatted in the
				' current culture.
				VirtualMeasurementButtonTooltip = String.Format(Globalization.CultureInfo.CurrentCulture, My.Resources.ViewModelResources.WaveRoiExtractionButton_TooltipWarning, 0.3)
				Return False
			End If
		End Function
	End Class
End Namespace
