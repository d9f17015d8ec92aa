' Selects the cells of the row named by the message in the target DataGrid, replacing the current
' cell selection. The row container comes from the grid's generator by the message's Index, and
' its cells are read from the row's DataGridCellsPresenter, found in the visual tree.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports Obdedex.MeasurementFramework.Measurement
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace Actions.DataGridActions
    Public Class SelectRowCellsAction
        Inherits DataGridTriggerActionBase(Of SelectRowCellsMessage)

        Protected Overrides Sub ExecuteAction()
            If Target Is Nothing Then Return

            ' The row must be scrolled into view and laid out first. A virtualized row that is off
            ' screen has no container, so the lookup below would return Nothing and no cells would
            ' be selected.
            Target.ScrollIntoView(Message.Content)
            Target.UpdateLayout()
            ' The old selection is dropped so only this row's cells end up selected.
            Target.SelectedCells.Clear()

            ' Index is the item's position in the grid's items; a row that is still not generated
            ' yields Nothing, and GetCells then returns an empty list.
            Dim row = TryCast(Target.ItemContainerGenerator.ContainerFromIndex(Message.Content.Index), DataGridRow)
            Dim cells = GetCells(Target, row)

            For Each cell In cells
                Dim info As New DataGridCellInfo(cell)
                If Not Target.SelectedCells.Contains(info) Then
                    Target.SelectedCells.Add(info)
                End If
            Next

        End Sub

        Private Shared Function GetCells(grid As DataGrid, row As DataGridRow) As IEnumerable(Of DataGridCell)
            Dim cells As New List(Of DataGridCell)

            If row Is Nothing Then Return cells

            Dim presenter = FindVisualChild(Of DataGridCellsPresenter)(row)
            If presenter Is Nothing Then Return cells

            For Each column In grid.Columns
                ' Cells are looked up by each column's DisplayIndex, and columns whose cell is not
                ' generated are skipped.
                Dim cell = TryCast(presenter.ItemContainerGenerator.ContainerFromIndex(column.DisplayIndex), DataGridCell)
                If cell IsNot Nothing Then cells.Add(cell)
            Next

            Return cells
        End Function

        ''' <summary>
        ''' Collects all descendants of type T in depth-first order, including ones nested inside an
        ''' earlier match.
        ''' </summary>
        Private Shared Function FindVisualChildren(Of T As DependencyObject)(depObj As DependencyObject) As IEnumerable(Of T)
            Dim l As New List(Of T)

            If depObj Is Nothing Then Return l

            For i As Integer = 0 To VisualTreeHelper.GetChildrenCount(depObj) - 1
                Dim child As DependencyObject = VisualTreeHelper.GetChild(depObj, i)

                If child IsNot Nothing AndAlso TypeOf child Is T Then
                    l.Add(DirectCast(child, T))
                End If

                For Each subItem As T In FindVisualChildren(Of T)(child)
                    l.Add(subItem)
                Next
            Next

            Return l
        End Function

        ''' <summary>
        ''' Returns the first match in that order, once the full list is built, or Nothing when
        ''' there is none.
        ''' </summary>
        Private Shared Function FindVisualChild(Of childItem As DependencyObject)(obj As DependencyObject) As childItem
            For Each child In FindVisualChildren(Of childItem)(obj)
                Return child
            Next

            Return Nothing
        End Function

    End Class
End Namespace
