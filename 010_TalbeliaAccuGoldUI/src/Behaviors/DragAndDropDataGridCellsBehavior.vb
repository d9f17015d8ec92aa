' Lets the user drag a block of selected grid cells out as text. Each time the selection changes,
' the code draws an adorner rectangle from the first selected cell to the last. A left mouse press
' on that rectangle starts a copy drag with text produced by the grid's view model. The adorner
' and its layer are kept in fields, so the next selection change, or an empty selection, can
' remove the old adorner and detach its handler.
Option Strict On
Option Explicit On

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Interactivity
Imports Obdedex.BuildingBlocks.Tracking
Imports Talbelia.AccuGold.UI.My.Resources
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session

Namespace Behaviors
	''' <summary>
	''' This behavior lets the cells of a datagrid drag and drop to another program.
	''' </summary>
	''' <remarks>
	''' It adorns a simple border around the focused cell and uses this border for drag and drop
	''' The selected cells are transformed to a formatted string that is handled by the ViewModel.
	''' </remarks>
	Public Class DragAndDropDataGridCellsBehavior
		Inherits Behavior(Of UIElement)

		Private _associatedDataGrid As DataGrid
		Private _gridSelectionAdorner As GridSelectionBorderAdorner
		Private _gridSelectionAdornerLayer As AdornerLayer

		Protected Overrides Sub OnAttached()
			' AssociatedObject is declared as UIElement, but this cast throws unless the behavior
			' is attached to a DataGrid.
			_associatedDataGrid = DirectCast(AssociatedObject, DataGrid)
			AddHandler _associatedDataGrid.SelectedCellsChanged, AddressOf DataGrid_OnSelectedCellsChanged
		End Sub

		Private Sub DataGrid_OnSelectedCellsChanged(sender As Object, e As SelectedCellsChangedEventArgs)

			Dim associatedDataGrid = DirectCast(sender, DataGrid)

			If associatedDataGrid.SelectedCells.Any() Then
				Dim firstCell = associatedDataGrid.SelectedCells.First()
				' GetCellContent returns Nothing for cells that are not realized, and the
				' null-conditional operator covers a missing column. The rectangle is only drawn
				' when both end cells have content.
				Dim firstSelectedFrameworkElement = firstCell.Column?.GetCellContent(firstCell.Item)
				Dim lastCell = associatedDataGrid.SelectedCells.Last()
				Dim lastSelectedFrameworkElement = lastCell.Column?.GetCellContent(lastCell.Item)

				If firstSelectedFrameworkElement IsNot Nothing AndAlso lastSelectedFrameworkElement IsNot Nothing Then


					Dim firstDataGridCell = DirectCast(firstSelectedFrameworkElement.Parent, DataGridCell)
					Dim lastDataGridCell = DirectCast(lastSelectedFrameworkElement.Parent, DataGridCell)


					Dim source = PresentationSource.FromVisual(firstDataGridCell)
					Dim destination = PresentationSource.FromVisual(lastDataGridCell)

					If source IsNot Nothing AndAlso destination IsNot Nothing Then

						' Both points are expressed in the first cell's coordinates, so the origin
						' is (0,0). Example: the first cell is at screen x=100 and the last cell,
						' in the same row, is at x=300 with a size of 80 by 20. The end point is
						' then (280,20), and the rectangle covers both cells.
						Dim selectionOrigin = firstDataGridCell.PointFromScreen(firstDataGridCell.PointToScreen(New Point(0, 0)))
						Dim selectionEnd = firstDataGridCell.PointFromScreen(lastDataGridCell.PointToScreen(New Point(lastDataGridCell.ActualWidth, lastDataGridCell.ActualHeight)))
						Dim selectionRectangle As Rect = New Rect(selectionOrigin, selectionEnd)

						' Remove an previously box 
						If _gridSelectionAdorner IsNot Nothing Then ResetGridSelectionAdorner()

						_gridSelectionAdorner = New GridSelectionBorderAdorner(firstDataGridCell, selectionRectangle)
						_gridSelectionAdorner.ToolTip = ViewResources.DragAndDropDataGridCellsBehavior_Tooltip
						_gridSelectionAdorner.Cursor = DirectCast(_associatedDataGrid.Resources("CursorOpenHand"), TextBlock).Cursor

						_gridSelectionAdornerLayer = AdornerLayer.GetAdornerLayer(firstDataGridCell)
						_gridSelectionAdornerLayer.Add(_gridSelectionAdorner)
						AddHandler _gridSelectionAdorner.PreviewMouseLeftButtonDown, AddressOf GridSelectionAdorner_DoDragDrop
						' If the selection is not empty but the cell content or a presentation
						' source is missing, the earlier adorner is left as it was. Only an empty
						' selection clears it in the else branch.
						Return
					End If
				End If
			Else
				ResetGridSelectionAdorner()
			End If
		End Sub

		''' <summary>
		''' Detaches the mouse handler so that a discarded adorner cannot start a drag. The layer
		''' field keeps its last value.
		''' </summary>
		Private Sub ResetGridSelectionAdorner()
			If _gridSelectionAdorner IsNot Nothing Then
				If _gridSelectionAdornerLayer IsNot Nothing Then _gridSelectionAdornerLayer.Remove(_gridSelectionAdorner)
				If _gridSelectionAdorner IsNot Nothing Then RemoveHandler _gridSelectionAdorner.PreviewMouseLeftButtonDown, AddressOf GridSelectionAdorner_DoDragDrop
				_gridSelectionAdorner = Nothing
			End If
		End Sub


		Private Sub GridSelectionAdorner_DoDragDrop(sender As Object, e As MouseButtonEventArgs)
			If e.LeftButton = MouseButtonState.Pressed Then
				' DataContext must be a GridViewModel. DoDragDrop returns only after the drag
				' ends, so feature usage is recorded once per completed drag attempt.
				Dim stringToDrop = DirectCast(_associatedDataGrid.DataContext, GridViewModel).ConvertSelectionToStringTable(_associatedDataGrid.SelectedCells)
				DragDrop.DoDragDrop(DirectCast(sender, DependencyObject), stringToDrop, DragDropEffects.Copy)
				TrackRegulator.CurrentTracker.FeatureTracker().SetFeatureUsed("List", "DragAndDrop")
			End If
		End Sub

	End Class
End Namespace
