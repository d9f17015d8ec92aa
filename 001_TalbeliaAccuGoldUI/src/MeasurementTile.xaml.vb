Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Media
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.Messages

Partial Public Class MeasurementTile
  
  Sub New()

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()
    ' Handlers are attached after InitializeComponent, because the named elements they use are
    ' only created there.
    InitHandlers()
    
    ' Registrieren einer Aktion, die die Bindings von Messwert und Einheit zwischen View und ViewModel updated.
    Messenger.Default.Register(Of RequestMatrixRefreshMessage)(Me, AddressOf OnRequestMatrixRefresh)
    
  End Sub
  
  ''' <summary>
  ''' Refresht die Bindungen von Messwert und Einheit, die in der Regel erst erneuert werden, wenn eine neue Messung durchgeführt wird oder die Einstellungen geändert werden.
  ''' </summary>
  ''' <param name="obj"></param>
  Private Sub OnRequestMatrixRefresh(ByVal obj As RequestMatrixRefreshMessage)
    ' Both TextBlocks need a Text binding; otherwise GetBindingExpressionBase returns Nothing and
    ' UpdateTarget throws.
    BindingOperations.GetBindingExpressionBase(TextBlockValue, TextBlock.TextProperty).UpdateTarget()
    BindingOperations.GetBindingExpressionBase(TextBlockUnit, TextBlock.TextProperty).UpdateTarget()
  End Sub
  
  Private Sub InitHandlers()
    AddHandler SizeChanged, AddressOf OnSizeChanged
    AddHandler BorderContainer.MouseEnter, AddressOf BorderContainerMouseEnter
    AddHandler BorderContainer.MouseLeave, AddressOf BorderContainerMouseLeave
    AddHandler Grid.MouseEnter, AddressOf GridMouseEnter
    AddHandler Grid.MouseLeave, AddressOf GridMouseLeave
    AddHandler Grid.PreviewMouseLeftButtonDown, AddressOf DoDragDrop
  End Sub
  
  Private Sub OnSizeChanged(ByVal sender As Object, ByVal e As SizeChangedEventArgs)
    SetLayout()
    ResizeFonts()
  End Sub
  
  Private Sub SetLayout()

    ' Examples: 400x200 gives ratio 2, "Big"; 500x200 gives 2.5, "Small"; 600x200 gives 3,
    ' "Normal". A height of 0 gives Infinity, which selects "Normal". A 0x0 size gives NaN, which
    ' matches no branch and keeps the current state.
    Dim ratio As Double = ActualWidth / ActualHeight

    ' set the visual state of the component depending on the ratio of width to height
    If ratio <= 2 Then
      VisualStateManager.GoToState(Me, "Big", True)
    ElseIf 2 < ratio AndAlso ratio < 3 Then
      VisualStateManager.GoToState(Me, "Small", True)  
    ElseIf 3 <= ratio Then
      VisualStateManager.GoToState(Me, "Normal", True)  
    End If

  End Sub
  
  Private Sub ResizeFonts()

    ' Example: 200x90 sums to 290, giving size 10; exactly 300 gives 14, and exactly 600 gives 18.
    ' Both label variants always get the same size.
    Dim sumHeightWidth As Double = ActualHeight + ActualWidth

    ' calculate the font size depending on the sum of height and width
    If sumHeightWidth < 300 Then
      TextBlockItemLabel.FontSize = 10
      TextBlockItemLabelTwoLines.FontSize = 10
    ElseIf sumHeightWidth < 600 Then
      TextBlockItemLabel.FontSize = 14
      TextBlockItemLabelTwoLines.FontSize = 14
    Else
      TextBlockItemLabel.FontSize = 18
      TextBlockItemLabelTwoLines.FontSize = 18
    End If

  End Sub
  
  Private Shared Function IsMeasurementFinished() As Boolean

    Dim locator As ViewModelLocator = TryCast(Application.Current.Resources("ViewModelLocator"), ViewModelLocator)
    ' If the locator or either view model is missing, the tile counts as finished, so hover, copy
    ' and drag stay enabled.
    If locator IsNot Nothing AndAlso locator.MainWindowViewModel IsNot Nothing AndAlso locator.MainWindowViewModel.MeasurementViewModel IsNot Nothing Then
      Return Not locator.MainWindowViewModel.MeasurementViewModel.CurrentMeasurementIsNotFinished
    End If

    ' true if not in measure mode
    Return True

  End Function
  
  ''' <summary>
  ''' This handler is hooked to preview button down, so a drag starts at once with no movement
  ''' threshold. DragDrop.DoDragDrop blocks until the drop ends.
  ''' </summary>
  Private Sub DoDragDrop(ByVal sender As Object, ByVal e As MouseEventArgs)
    Dim sourceGrid As Grid = TryCast(sender, Grid)
    If sourceGrid IsNot Nothing AndAlso IsMeasurementFinished() AndAlso e.LeftButton = MouseButtonState.Pressed Then
      ' The dragged text is the displayed value, a tab, then the displayed unit.
      DragDrop.DoDragDrop(sourceGrid, TextBlockValue.Text & vbTab & TextBlockUnit.Text, DragDropEffects.Copy)
    End If
  End Sub
  
  Private Sub BorderContainerMouseEnter(ByVal sender As Object, ByVal e As MouseEventArgs)
    Dim item As MeasurementItem = TryCast(DataContext, MeasurementItem)
    ' Wenn der MeasurementItem existiert und nicht Empty ist können Aktionen (siehe Handler) durchgeführt werden
    If IsMeasurementFinished() AndAlso item IsNot Nothing AndAlso TypeOf item.Result IsNot ValueEmpty Then
      BorderContainer.BorderBrush = TryCast((New BrushConverter()).ConvertFromString("#C7C7C7"), Brush)
      BorderContainer.Background = TryCast((New BrushConverter()).ConvertFromString("#F5F5F5"), Brush)
      ButtonCopyToClipboard.Visibility = Visibility.Visible
      ButtonCopyToClipboard.ToolTip = My.Resources.ViewResources.MeasurementTile_CopyButton_Tooltip
      ChangeMeasurementItemMenu.ToolTip = My.Resources.ViewResources.MeasurementTile_EditMenu_Tooltip
    End If
  End Sub

  Private Sub BorderContainerMouseLeave(ByVal sender As Object, ByVal e As MouseEventArgs)
    If IsMeasurementFinished() Then
      ' Resource references restore the themed brushes, so later resource changes still apply.
      BorderContainer.SetResourceReference(Control.BackgroundProperty, "AccuGoldWhiteBackground")
      BorderContainer.SetResourceReference(Control.BorderBrushProperty, "AccuGoldGrayBorder")
    End If
    ' nur den copy Button reseten. Das Menu kann offen und benutzt sein, MouseLeave darf es nicht wieder verstecken.
    ButtonCopyToClipboard.Visibility = Visibility.Hidden
    ButtonCopyToClipboard.ToolTip = Nothing
    ChangeMeasurementItemMenu.ToolTip = Nothing
  End Sub
  
  Private Sub GridMouseEnter(ByVal sender As Object, ByVal e As MouseEventArgs)
    If IsMeasurementFinished() Then
      ' CType throws if the CursorOpenHand resource is missing or is not a TextBlock.
      Grid.Cursor = CType(Resources("CursorOpenHand"), TextBlock).Cursor
      Grid.ToolTip = My.Resources.ViewResources.MeasurementTile_DragDropHint_Tooltip
    End If
  End Sub
  
  Private Sub GridMouseLeave(ByVal sender As Object, ByVal e As MouseEventArgs)
    ' Setting Nothing lets the cursor fall back to the inherited one.
    Grid.Cursor = Nothing
    Grid.ToolTip = Nothing
  End Sub

End Class
