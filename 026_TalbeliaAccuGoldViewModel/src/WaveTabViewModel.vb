' Backs the wave tab of the view: it follows the mouse over the wave target, turns its pixel
' position into a time point, and publishes the cursor time, the values under the horizontal
' cursor line and a colour-tagged legend of wave values at that time. Mouse tracking runs only
' while the WaveTarget setter has hooked MouseMove, and Dispose unhooks it again. The constructor
' builds the commands and registers volts and amperes in the shared ROI averaging cache.
' Extracting a virtual measurement copies the ROI time range of the selected measurement into a
' new measurement, inserts it after the source and switches the shell to the Measure tab.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Formats.Rendering
Imports Obdedex.MeasurementFramework.Formats.Rendering.ROI
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.Devices
Imports Talbelia.AccuGold.ViewModel.WaveTab
Imports Obdedex.MeasurementFramework.Values


Partial Public Class WaveTabViewModel
    Inherits WaveViewModelBase

#Region "Properties change notifies"
    Public Const YCursorValuesPN As String = "YCursorValues"
    Public Const IsWaveCursorVisiblePN As String = "IsWaveCursorVisible"
    Public Const WaveValuesForCurrentXPositionPN As String = "WaveValuesForCurrentXPosition"
    Public Const CursorTimePN As String = "CursorTime"
    Public Const YCursorPositionPN As String = "YCursorPosition"

    Public Const XCursorPositionPN As String = "XCursorPosition"
    Public Const VirtualMeasurementButtonTooltipPN As String = "VirtualMeasurementButtonTooltip"
    Private _yCursorPosition As Single
    Private _xCursorPosition As Single
#End Region

    ''' <summary>
    ''' Always holds an ObservableCollection once set, so the DirectCast in the getter succeeds;
    ''' before the first mouse move or legend update it is Nothing.
    ''' </summary>
    Private _waveValuesForCurrentXPosition As Collection(Of MeasurementItemAndColor)

    Public ReadOnly Property WaveValuesForCurrentXPosition As ObservableCollection(Of MeasurementItemAndColor)
        Get
            Return DirectCast(_waveValuesForCurrentXPosition, ObservableCollection(Of MeasurementItemAndColor))
        End Get
    End Property

    ''' <summary>
    ''' The first call creates the collection; later calls merge into the existing instance, so a
    ''' bound legend keeps its items instead of being handed a new list on each mouse move.
    ''' </summary>
    Private Sub SetWaveValuesForCurrentXPosition(value As List(Of MeasurementItemAndColor))
        If _waveValuesForCurrentXPosition Is Nothing Then
            _waveValuesForCurrentXPosition = New ObservableCollection(Of MeasurementItemAndColor)(value)
        Else
            CursorLegendItemsMerger.Merge(DirectCast(_waveValuesForCurrentXPosition, ObservableCollection(Of MeasurementItemAndColor)), value)
        End If
        RaisePropertyChanged(WaveValuesForCurrentXPositionPN)
    End Sub

    Public Property YCursorPosition As Single
        Get
            Return _yCursorPosition
        End Get
        Set(value As Single)
            _yCursorPosition = value
            RaisePropertyChanged(YCursorPositionPN)
        End Set
    End Property

    Public Property XCursorPosition As Single
        Get
            Return _xCursorPosition
        End Get
        Set(value As Single)
            _xCursorPosition = value
            RaisePropertyChanged(XCursorPositionPN)
        End Set
    End Property

    Public Overrides Property WaveTarget As ScrollViewerViewModel
        Get
            Return MyBase.WaveTarget
        End Get
        Set(value As ScrollViewerViewModel)
            ' The handler is removed from the old target before the swap, so moves over a replaced
            ' target stop updating this view model and a re-set target is not hooked twice.
            If MyBase.WaveTarget IsNot Nothing Then
                RemoveHandler MyBase.WaveTarget.MouseMove, AddressOf WaveTargetMouseMove
            End If
            MyBase.WaveTarget = value
            If value IsNot Nothing Then
                AddHandler MyBase.WaveTarget.MouseMove, AddressOf WaveTargetMouseMove
            End If
        End Set
    End Property

    Private _roiBehavior As RoiBehavior

    ''' <summary>
    ''' The setter dereferences the new value at once, so it must not be Nothing; ROI changes are
    ''' then routed to OnRoiStartEndTimeChanged.
    ''' </summary>
    Public Property RoiBehavior As RoiBehavior
        Get
            Return _roiBehavior
        End Get
        Set(value As RoiBehavior)
            _roiBehavior = value
            _roiBehavior.ChangedCallback = AddressOf OnRoiStartEndTimeChanged
        End Set
    End Property

    ''' <summary>
    ''' Runs after each ROI start or end change so that controls re-check whether the new range can
    ''' be extracted.
    ''' </summary>
    Private Sub OnRoiStartEndTimeChanged()
        ExtractVirtualMeasurementCommand.RaiseCanExecuteChanged()
        ' Assigns the auto-ROI command to itself so that whatever its setter does on assignment
        ' runs again after the ROI changed.
        SetAutoRoiUICommand.Command = SetAutoRoiUICommand.Command
    End Sub

    ''' <summary>
    ''' NaN marks that no Y cursor values have been computed yet, which forces the first
    ''' calculation.
    ''' </summary>
    Private _oldMouseYValue As Double = Double.NaN
    Private _isWaveCursorVisible As Boolean

    Public Sub New()
        InitCommands()
        InitRoiCalculation()
    End Sub

    Private _yCursorValues As New Collection(Of MeasurementItem)

    Public Property YCursorValues As Collection(Of MeasurementItem)
        Get
            Return _yCursorValues
        End Get
        Private Set(value As Collection(Of MeasurementItem))
            _yCursorValues = value
            RaisePropertyChanged(YCursorValuesPN)
        End Set
    End Property

    ''' <summary>
    ''' Reports visible only while waves exist, even if a mouse move set the flag.
    ''' </summary>
    Public Property IsWaveCursorVisible As Boolean
        Get
            Return _isWaveCursorVisible AndAlso HasWaves
        End Get
        Private Set(value As Boolean)
            _isWaveCursorVisible = value
            RaisePropertyChanged(IsWaveCursorVisiblePN)
        End Set
    End Property

    ''' <summary>
    ''' One shared item is updated in place by SetCursorTime, so bindings see the new time only
    ''' through the CursorTime change notification.
    ''' </summary>
    Private ReadOnly _cursorTime As New MeasurementItem(New ValueOfDouble(0, 3, StandardUnits.Second), MeasurementDevice.Empty(),
                                                        New MeasurementItemIdentifierTriple(StandardItemTypes.TimePoint, StandardSensorTypes.EmptySensor, MeasurementDevice.Empty().DeviceType))

    Public ReadOnly Property CursorTime As MeasurementItem
        Get
            Return _cursorTime
        End Get
    End Property

    Private _extractVirtualMeasurementCommand As RelayCommand(Of List(Of Object))

    Public ReadOnly Property ExtractVirtualMeasurementCommand As RelayCommand(Of List(Of Object))
        Get
            Return _extractVirtualMeasurementCommand
        End Get
    End Property

    Private _virtualMeasurementCommandTooltip As String

    Public Property VirtualMeasurementButtonTooltip As String
        Get
            Return _virtualMeasurementCommandTooltip
        End Get
        Private Set(value As String)
            _virtualMeasurementCommandTooltip = value
            RaisePropertyChanged(VirtualMeasurementButtonTooltipPN)
        End Set
    End Property

#Region "waveValues measurementitems based on x and y worth"

    ''' <summary>
    ''' The position is taken relative to the wave target, and all cursor state is derived from it
    ''' in the order position, Y values, then time and wave values.
    ''' </summary>
    Private Sub WaveTargetMouseMove(sender As Object, e As MouseEventArgs)
        Dim pos As Point = e.GetPosition(WaveTarget)
        IsWaveCursorVisible = True
        UpdateCursorPosition(pos)
        UpdateYCursorValues(pos.Y)
        UpdateWaveValuesAtXCursor(pos.X)
    End Sub

    Private Sub UpdateCursorPosition(pos As Point)
        YCursorPosition = CSng(pos.Y)
        XCursorPosition = CSng(pos.X)
    End Sub

    ''' <summary>
    ''' Y values are recomputed only on the first move or after a vertical move of more than 1 DIP;
    ''' e.g. last value 100 and new value 100.8 keeps the old values, 101.5 recomputes them.
    ''' </summary>
    Private Sub UpdateYCursorValues(mouseY As Double)
        If RenderedWaves IsNot Nothing AndAlso (Double.IsNaN(_oldMouseYValue) OrElse Math.Abs(mouseY - _oldMouseYValue) > 1) _
            Then
            YCursorValues = RenderedWaves.GetValuesByMouseYDip(mouseY, MeasurementItemComonents.Value)
            _oldMouseYValue = mouseY
        End If
    End Sub

    Private Sub UpdateWaveValuesAtXCursor(mouseX As Double)
        If RenderedWaves Is Nothing Then
            Return
        End If
        ' The normalizer maps the X pixel to a time using the global viewport and the current
        ' target width, so the same pixel gives another time after zooming.
        Dim normalizer As New DipNormalizer(RenderedWaves.GlobalViewPortData)
        Dim time As Double = normalizer.GetTimePoint(mouseX, WaveTarget.ActualWidth)
        SetCursorTime(time)
        SetWaveValues(time)
    End Sub

    ''' <summary>
    ''' Builds a new legend list from every rendered wave, then merges it into the bound collection.
    ''' </summary>
    Private Sub SetWaveValues(time As Double)
        If RenderedWaves Is Nothing Then
            Return
        End If
        Dim result = New List(Of MeasurementItemAndColor)
        Dim waveValues As MeasurementItemCollection = RenderedWaves.GetValuesByTime(time)
        For Each currentItem As IGraphRenderable In Me.RenderedWaves.Items
            AddItemAndColor(currentItem, waveValues, result)
        Next
        SetWaveValuesForCurrentXPosition(result)

    End Sub

    ''' <summary>
    ''' Only waves rendered with a FormatForValueOfWave get an entry; other renderables are skipped.
    ''' </summary>
    Private Shared Sub AddItemAndColor(currentItem As IGraphRenderable, _
                                       waveValues As MeasurementItemCollection, collection As List(Of MeasurementItemAndColor))
        Dim formattedWaveItem = TryCast(currentItem, FormattedMeasurementItemForGraphRepresentation)
        Dim measurementItemAndColor As MeasurementItemAndColor = Nothing
        If formattedWaveItem IsNot Nothing Then

            Dim formatForWave = TryCast(formattedWaveItem.Format, FormatForValueOfWave)

            If formatForWave IsNot Nothing Then
                measurementItemAndColor = New MeasurementItemAndColor() With _
                                          {.Color = formatForWave.StrokeColor, .WaveMeasurementItem = formattedWaveItem.Item, _
                                           .WaveGraphRenderable = currentItem}
            End If
            ' A wave whose identifier has no value at this time is still listed with its colour,
            ' but its ResultMeasurementItem stays unset.
            If waveValues.Contains(formattedWaveItem.Item.IdentifierTriple) And measurementItemAndColor IsNot Nothing Then
                Dim resultMeasurementItem = waveValues(formattedWaveItem.Item.IdentifierTriple)
                measurementItemAndColor.ResultMeasurementItem = resultMeasurementItem
            End If
            If measurementItemAndColor IsNot Nothing Then
                collection.Add(measurementItemAndColor)
            End If

        End If

    End Sub

    Private Sub SetCursorTime(time As Double)
        CursorTime.Result.SetData(time)
        RaisePropertyChanged(CursorTimePN)


    End Sub

#End Region

    ''' <summary>
    ''' Shared and idempotent: the Contains checks mean that each new instance leaves the global
    ''' ignore list unchanged after the first.
    ''' </summary>
    Private Shared Sub InitRoiCalculation()
        IgnoreZeroAtSpecialUnitsInRoiValuesCalculatorAverageItems()

    End Sub

    ''' <summary>
    ''' Volt and ampere are added to the global list of units whose zero values are ignored when ROI
    ''' averages are computed; this affects every RoiValuesCalculator user, not only this tab.
    ''' </summary>
    Private Shared Sub IgnoreZeroAtSpecialUnitsInRoiValuesCalculatorAverageItems()
        If Not RoiValuesCalculator.IgnoreZeroForUnitsCache.IgnoreUnits.Contains(StandardUnits.Volt) Then
            RoiValuesCalculator.IgnoreZeroForUnitsCache.IgnoreUnits.Add(StandardUnits.Volt)
        End If
        If Not RoiValuesCalculator.IgnoreZeroForUnitsCache.IgnoreUnits.Contains(StandardUnits.Ampere) Then
            RoiValuesCalculator.IgnoreZeroForUnitsCache.IgnoreUnits.Add(StandardUnits.Ampere)
        End If
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If MyBase.WaveTarget IsNot Nothing Then
            RemoveHandler MyBase.WaveTarget.MouseMove, AddressOf WaveTargetMouseMove
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Selecting another measurement hides the cursor until the mouse moves again.
    ''' </summary>
    Protected Overrides Sub ModelSelectedMeasurementChanged(sender As Object, e As SingleMeasurementEventArgs)

        MyBase.ModelSelectedMeasurementChanged(sender, e)
        IsWaveCursorVisible = False
    End Sub

    Protected Overrides Sub UpdateLegend()
        MyBase.UpdateLegend()
        ' After the base legend changes, the cursor legend is rebuilt with Double.MinValue as the
        ' time, a point before any real cursor position.
        SetWaveValues(Double.MinValue)
    End Sub

    Private Sub OnExtractVirtualMeasurement(parameters As List(Of Object))
        Dim timeRange = GetTimeRange(parameters)
        CreateAndInsertVirtualMeasurement(timeRange.Item1, timeRange.Item2)
    End Sub

    ''' <summary>
    ''' Expects exactly two parameters, start then end in seconds; with any other count both are
    ''' NaN, and a value that does not parse becomes 0.
    ''' </summary>
    Private Shared Function GetTimeRange(parameters As List(Of Object)) As Tuple(Of Double, Double)
        Dim startTime = Double.NaN
        Dim endTime = Double.NaN
        If parameters IsNot Nothing AndAlso parameters.Count = 2 Then

            Double.TryParse(CStr(parameters(0)), startTime)
            Double.TryParse(CStr(parameters(1)), endTime)
        End If
        Return New Tuple(Of Double, Double)(startTime, endTime)
    End Function


    Private Function CanExecuteVirtualMeasurement(parameters As List(Of Object)) As Boolean
        Dim timePoints01 As Tuple(Of Double, Double) = GetTimeRange(parameters)

        ' The difference is converted to milliseconds; e.g. 1.0 s to 1.0002 s is 0.2 ms and is
        ' rejected. NaN times make the comparison false, so a missing range also disables the
        ' command.
        If (timePoints01.Item2 - timePoints01.Item1)*1000 > 0.3 Then
            VirtualMeasurementButtonTooltip = "Extract to new measurement from Region of Interest"
            Return True
        End If
        VirtualMeasurementButtonTooltip = String.Format(System.Globalization.CultureInfo.CurrentCulture,
                                                        "Extracted measurements can only be created for ROIs longer than {0} ms.",
                                                        0.3)
        Return False
    End Function

    ''' <summary>
    ''' Does nothing without a selected measurement; without a session the extracted measurement is
    ''' built but never stored.
    ''' </summary>
    Private Sub CreateAndInsertVirtualMeasurement(startTime As Double, endTime As Double)
        Dim sourceMeasurement As SingleMeasurement = Model.SelectedMeasurement
        Dim configuration As IParametrizeAVirtualMeasurement = New MeasurementCreatorConfiguration()
        If sourceMeasurement IsNot Nothing Then

            Dim singleMeasurement As SingleMeasurement = (New MeasurementExtractor(sourceMeasurement,
                                                                                   configuration)).CreateFromRoi(startTime,
                                                                                                                 endTime)
            ' The new measurement is upgraded against the model's device before it is added.
            singleMeasurement = ItemTypesUpgrader.UpgradeMeasurement(singleMeasurement, Model.Device)
            If Model.Session IsNot Nothing Then
                ' Inserting at the source index plus one places the extract directly after its
                ' source, and it becomes the selection before the tab switch.
                Model.Session.Measurements.Items.Insert(sourceMeasurement.Index + 1, singleMeasurement)
                Model.SelectedMeasurement = singleMeasurement
                ChangeViewToMeasureView()
            End If

        End If
    End Sub

    Private Shared Sub ChangeViewToMeasureView()
        Dim shellViewModel = ViewModelLocator.ShellViewModel
        If shellViewModel IsNot Nothing Then
            shellViewModel.SelectedTab = Tab.Measure
        End If
    End Sub
End Class
