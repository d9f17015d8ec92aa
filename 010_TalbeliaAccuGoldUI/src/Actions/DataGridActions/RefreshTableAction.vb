Option Strict On
Option Explicit On

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Media
Imports Obdedex.MeasurementFramework.Converters
Imports Talbelia.AccuGold.ViewModel.Messages
Namespace Actions.DataGridActions


	''' <summary>
	''' Refreshes change to the table (columns). It forces to columns to redraw all content.
	''' This action is used after unit change or availability of columns.
	''' </summary>
	Public Class RefreshTableAction
		Inherits DataGridTriggerActionBase(Of RefreshTableMessage)


		Protected Overrides Sub ExecuteAction()
			If Not Target Is Nothing Then
				' Every column must be a DataGridTemplateColumn, because the loop variable's type
				' casts each column and any other column type throws InvalidCastException.
				For Each tableColumn As DataGridTemplateColumn In Target.Columns
					RefreshColumnCells(Target, tableColumn)
					RefreshColumnHeader(Target, tableColumn)
				Next

				' Workaround this is neccessary to avoid the datagrid column header is partially cutted after column visibility changed
				ResizeColumnsToContent()
			End If
		End Sub


        ''' <summary>
        ''' Workaround for cutted column header content
        ''' </summary>
        ''' <remarks>
        ''' It seems the datagrid uses the layout of the data of the first row to set the size of the columns. This is bad
        ''' because a long text can not be shown and all other content of shorter rows is cutted off. When the columns are resized
        ''' to auto+1 the columns are indeed larger that all contents. After a layout update change the size of the columns is
        ''' set to the the needed size e.g. size of the longest element in the column
        ''' </remarks>
        Private Sub ResizeColumnsToContent()
			For Each tableColumn As DataGridColumn In Target.Columns
				' Collapsing every column to zero throws away the widths taken from the first
				' rows, so the Auto pass below measures from scratch.
				tableColumn.Width = 0
			Next

			' A layout pass must run between the two width assignments; without it the zero width
			' is never measured and Auto keeps the old, cut-off size.
			Target.UpdateLayout()
			For Each tableColumn As DataGridColumn In Target.Columns
				tableColumn.Width = New DataGridLength(1, DataGridLengthUnitType.Auto)
			Next
		End Sub


        ''' <summary>
        ''' Cells with visibility status binding need to update when the availability of a row changes.
        ''' </summary>
        ''' <param name="dataGrid">The table datagrid.</param>
        ''' <param name="column">The column to handle.</param>
        Private Shared Sub RefreshColumnCells(dataGrid As DataGrid, column As DataGridTemplateColumn)
			For Each item In dataGrid.Items
				' Rows whose content has not been generated, such as virtualized rows off screen,
				' give Nothing and are skipped.
				Dim cell = TryCast(column.GetCellContent(item), ContentPresenter)
				If cell Is Nothing Then Continue For
				' Only a TextBlock named "CellContentLabel" in the cell template is refreshed;
				' cells without one are left as they are.
				Dim textBlock = TryCast(cell.ContentTemplate.FindName("CellContentLabel", cell), TextBlock)
				If textBlock Is Nothing Then Continue For

                ' UpdateTarget reads the source value again, so the converter runs with its
                ' current settings, such as IncludeUnit.
                BindingOperations.GetBindingExpressionBase(textBlock, TextBlock.TextProperty).UpdateTarget()

			Next

		End Sub


        ''' <summary>
        ''' Column Header has a text binding to its unit. If the unit changes the binding expression needs to update to display the change.
        ''' </summary>
        ''' <param name="dataGrid">The table datagrid.</param>
        ''' <param name="column">The column to handle.</param>
        Private Sub RefreshColumnHeader(dataGrid As DataGrid, column As DataGridTemplateColumn)
			Dim header = GetHeader(column, dataGrid)
			' If no header has been generated for the column, header is Nothing and FindChild
			' returns Nothing, so the refresh is skipped.
			Dim unitLabel = RefreshTableAction.FindChild(Of TextBlock)(header, "UnitLabelTextBlock")

			If Not unitLabel Is Nothing Then
				BindingOperations.GetBindingExpressionBase(unitLabel, TextBlock.TextProperty).UpdateTarget()
			End If
		End Sub


		''' <summary>
		''' Depth-first search of the whole visual tree below reference; returns the first header
		''' bound to this exact column instance, or Nothing.
		''' </summary>
		Private Function GetHeader(column As DataGridColumn, reference As DependencyObject) As DataGridColumnHeader
			For i As Integer = 0 To VisualTreeHelper.GetChildrenCount(reference) - 1
				Dim child As DependencyObject = VisualTreeHelper.GetChild(reference, i)
				Dim dataGridColumnHeader As DataGridColumnHeader = TryCast(child, DataGridColumnHeader)

				' If the current visual is the right one, return it.
				If dataGridColumnHeader IsNot Nothing AndAlso dataGridColumnHeader.Column Is column Then
					Return dataGridColumnHeader
				End If

				' Recursively call this method to continue searching in
				' child elements.
				Dim childItem = GetHeader(column, child)
				If childItem IsNot Nothing Then
					Return childItem
				End If

			Next

			' If we have not found a matching visual, return null.
			Return Nothing

		End Function


		''' <summary>
		''' Enumerates nested controls of a control (recursively)
		''' </summary>
		''' <typeparam name="T">The type of the control to find.</typeparam>
		''' <param name="parent">The parent control (container).</param>
		''' <param name="childName">Name of the control to find.</param>
		''' <returns>The first found control. Or default type T.</returns>
		Public Shared Function FindChild(Of T As DependencyObject)(parent As DependencyObject, childName As String) As T
			If parent Is Nothing Then Return Nothing

			Dim foundChild As T = Nothing

			For i = 0 To VisualTreeHelper.GetChildrenCount(parent) - 1
				Dim child = VisualTreeHelper.GetChild(parent, i)

				Dim typedChild As T = TryCast(child, T)

				' An element of type T whose name does not match is skipped without searching its
				' children.
				If typedChild Is Nothing Then
					foundChild = FindChild(Of T)(child, childName)
					If foundChild Is Nothing Then Continue For
					Exit For
				Else
					' An empty or Nothing name matches the first element of type T found.
					If Not String.IsNullOrEmpty(childName) Then
						Dim frameworkElement As FrameworkElement = TryCast(child, FrameworkElement)
						If frameworkElement Is Nothing OrElse frameworkElement.Name <> childName Then
							Continue For
						End If
					End If

					foundChild = DirectCast(child, T)
					Exit For

				End If

			Next

			Return foundChild

		End Function

	End Class
End Namespace
