' Tile control that shows a measurement's value, unit, item and sensor, and reacts to resizing,
' hovering and dragging. Size changes pick a visual state from the aspect ratio and font sizes
' from width plus height. Hover effects and dragging depend on IsMeasurementFinished, so they stay
' off while the current measurement is still running. A drag carries the value and unit as
' tab-separated text. A messenger message forces the four text bindings to re-read their sources.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Media
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Tracking
Imports Obdedex.BuildingBlocks.Tracking.Contract
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.Messages

Partial Public Class MeasurementTile
 Public Sub New()

  InitializeComponent()
  ' Must follow InitializeComponent, because the handlers attach to the named elements
  ' GridContainer and Grid that it creates.
  InitHandlers()
  ' Me is the recipient, so every RequestMatrixRefreshMessage sent through the default messenger
  ' refreshes this tile.
  Messenger.Default.Register(Of RequestMatrixRefreshMessage)(Me, AddressOf OnRequestMatrixRefresh)
 End Sub

 Private Sub OnRequestMatrixRefresh(obj As RequestMatrixRefreshMessage)
  'Is not refreshed on property setter in model... dont know why... so do it manualy
  BindingOperations.GetBindingExpressionBase(TextBlockValue, TextBlock.TextProperty).UpdateTarget()
  ' UpdateTarget pulls the current source value into the TextBlock, so the displayed text changes
  ' even without a change notification.
  BindingOperations.GetBindingExpressionBase(TextBlockUnit, TextBlock.TextProperty).UpdateTarget()
  BindingOperations.GetBindingExpressionBase(TextBlockItem, TextBlock.TextProperty).UpdateTarget()
  BindingOperations.GetBindingExpressionBase(TextBlockSensor, TextBlock.TextProperty).UpdateTarget()
 End Sub
#Region "handler init"
 Private Sub InitHandlers()
  AddHandler Me.SizeChanged, New SizeChangedEventHandler(AddressOf OnSizeChanged)
  AddHandler GridContainer.MouseEnter, New MouseEventHandler(AddressOf GridContainerMouseEnter)
  AddHandler GridContainer.MouseLeave, New MouseEventHandler(AddressOf GridContainerMouseLeave)
  AddHandler Grid.MouseEnter, New MouseEventHandler(AddressOf GridMouseEnter)
  AddHandler Grid.MouseLeave, New MouseEventHandler(AddressOf GridMouseLeave)
  ' The Preview (tunneling) event reaches Grid before its child elements handle the press.
  AddHandler Grid.PreviewMouseLeftButtonDown, New MouseButtonEventHandler(AddressOf DoDragDrop)
 End Sub
#End Region

#Region "resize handling"
 Private Sub OnSizeChanged(sender As Object, e As SizeChangedEventArgs)
  ' Both steps read the current ActualWidth and ActualHeight, so they stay consistent with each
  ' other.
  SetLayout()
  ResizeFonts()
 End Sub

 Private Sub SetLayout()
  ' For example, 360x200 gives 1.8, which is Big; 500x200 gives 2.5, which is Small; 600x200 gives
  ' 3, which is Normal. A height of zero gives Infinity, which is Normal; both zero gives NaN,
  ' which matches no branch and leaves the state unchanged.
  Dim ratio = ActualWidth/ActualHeight
  If ratio <= 1.8 Then
   VisualStateManager.GoToState(Me, "Big", True)
  ElseIf 1.8 < ratio AndAlso ratio < 3 Then
   VisualStateManager.GoToState(Me, "Small", True)
  ElseIf 3 <= ratio Then
   VisualStateManager.GoToState(Me, "Normal", True)
  End If
 End Sub

 Private Sub ResizeFonts()
  ' A plain sum of width and height: 200x80 gives 280, so 9pt; 400x150 gives 550, so 12pt.
  Dim diag = ActualHeight + ActualWidth
  If diag < 300 Then
   TextBlockItem.FontSize = 9
   TextBlockSensor.FontSize = 9
  ElseIf diag < 600 Then
   TextBlockItem.FontSize = 12
   TextBlockSensor.FontSize = 12
  Else
   TextBlockItem.FontSize = 16
   TextBlockSensor.FontSize = 16
  End If
 End Sub
#End Region

#Region "dragdrop handling"
 ''' <summary>
 ''' Returns True when the locator or a nested view model is missing, which leaves the interactions
 ''' enabled.
 ''' </summary>
 Private Shared Function IsMeasurementFinished() As Boolean
  Dim viewmodel = TryCast(Application.Current.Resources("ViewModelLocator"), ViewModelLocator)
  If (Not IsNothing(viewmodel)) AndAlso (Not IsNothing(viewmodel.MainWindowViewModel)) AndAlso (Not IsNothing(viewmodel.MainWindowViewModel.MeasurementViewModel)) Then
   Return Not viewmodel.MainWindowViewModel.MeasurementViewModel.CurrentMeasurementIsNotFinished
  Else
   Return True
  End If
 End Function
 Private Sub DoDragDrop(sender As Object, e As System.Windows.Input.MouseEventArgs)
  Dim draggedGrid = TryCast(sender, Grid)
  If Not IsNothing(draggedGrid) Then
   If IsMeasurementFinished() AndAlso e.LeftButton = MouseButtonState.Pressed Then
    ' For example, "12.5" and "mm" become "12.5", a tab, then "mm". DoDragDrop blocks until the
    ' drag ends, so usage is tracked whether or not the drop was accepted.
    DragDrop.DoDragDrop(draggedGrid, TextBlockValue.Text & "" & vbTab & "" & TextBlockUnit.Text, DragDropEffects.Copy)
    TrackRegulator.CurrentTracker.FeatureTracker().SetFeatureUsed("MeasurementMatrix", "DragAndDrop")
   End If
  End If
 End Sub

 Private Sub GridContainerMouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)

  Dim item = TryCast(DataContext, MeasurementItem)
  ' The highlight and copy button appear only when a non-empty result exists.
  If IsMeasurementFinished() AndAlso (Not IsNothing(item)) AndAlso (Not TypeOf item.Result Is ValueEmpty) Then
   GridContainer.Background = TryCast(New BrushConverter().ConvertFromString("#FF19478A"), Brush)
   ButtonCopyToClipboard.Visibility = Visibility.Visible
  End If
 End Sub

 Private Sub GridContainerMouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)
  ' The background is reset only when finished, but the button is hidden in every case.
  If IsMeasurementFinished() Then GridContainer.Background = DirectCast(Resources("Gray"), Brush)
  ButtonCopyToClipboard.Visibility = Visibility.Hidden
 End Sub

 Private Sub GridMouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)
  If IsMeasurementFinished() Then
   ' The cursor is borrowed from a TextBlock stored as a resource.
   Grid.Cursor = DirectCast(Resources("CursorOpenHand"), TextBlock).Cursor
   Grid.ToolTip = My.Resources.ViewResources.MeasurementTile_DragDropHint_Tooltip
  End If
 End Sub

 Private Sub GridMouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)
  ' Cleared unconditionally, so the defaults return even if the measurement state changed during
  ' the hover.
  Grid.Cursor = Nothing
  Grid.ToolTip = Nothing
 End Sub
#End Region
End Class
