' Makes the target DataGrid re-read the bound text in every template column when a refresh message
' arrives, then resizes all columns to fit. For each column it re-evaluates the Text binding of a
' named TextBlock in each realized cell and in the column header. Cells and headers are found
' through the visual tree, so only elements WPF has already generated are touched.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Media
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace Actions.DataGridActions
    Public Class RefreshTableAction
        Inherits DataGridTriggerActionBase(Of RefreshTableMessage)

        ''' <summary>
        ''' Text is refreshed before the resize so column widths are measured against the updated
        ''' content.
        ''' </summary>
        Protected Overrides Sub ExecuteAction()
            If Target Is Nothing Then Return

            For Each column As DataGridTemplateColumn In Target.Columns

                RefreshColumnCells(Target, column)
                RefreshColumnHeader(Target, column)
            Next

            ResizeColumnsToContent()
        End Sub

        ''' <summary>
        ''' Setting every width to zero and laying out first discards the widths measured before, so
        ''' Auto is measured anew from current content and a column can narrow as well as widen.
        ''' </summary>
        Private Sub ResizeColumnsToContent()
            For Each column In Target.Columns
                column.Width = 0R
            Next

            Target.UpdateLayout()

            For Each column In Target.Columns
                column.Width = New DataGridLength(1, DataGridLengthUnitType.Auto)
            Next
        End Sub

        Private Shared Sub RefreshColumnCells(dataGrid As DataGrid, column As DataGridTemplateColumn)
            ' GetCellContent yields Nothing for items whose rows are not generated, such as
            ' virtualized rows off screen, and those are skipped.
            For Each item In dataGrid.Items

                Dim cellContent = TryCast(column.GetCellContent(item), ContentPresenter)
                If cellContent Is Nothing Then Continue For

                Dim cellContentLabel = TryCast(cellContent.ContentTemplate.FindName("CellContentLabel", cellContent), TextBlock)
                If cellContentLabel Is Nothing Then Continue For

                ' Rebind Textblock Text Property - see: https://msdn.microsoft.com/en-us/library/system.windows.data.bindingexpressionbase(v=vs.110).aspx
                BindingOperations.GetBindingExpressionBase(cellContentLabel, TextBlock.TextProperty).UpdateTarget()
            Next
        End Sub


        Private Sub RefreshColumnHeader(dataGrid As DataGrid, column As DataGridTemplateColumn)
            ' GetHeader locates this column's header in the grid, and FindChild then searches it
            ' for the unit label; a header without that label is left alone.
            Dim unit = FindChild(Of TextBlock)(GetHeader(column, dataGrid), "UnitLabelTextBlock")
            If unit Is Nothing Then Return

            ' Rebind Textblock Text Property - see: https://msdn.microsoft.com/en-us/library/system.windows.data.bindingexpressionbase(v=vs.110).aspx
            BindingOperations.GetBindingExpressionBase(unit, TextBlock.TextProperty).UpdateTarget()
        End Sub

        ''' <summary>
        ''' Depth-first search below reference for the DataGridColumnHeader bound to column,
        ''' returning Nothing when no header for it has been generated.
        ''' </summary>
        Private Function GetHeader(column As DataGridColumn, reference As DependencyObject) As DataGridColumnHeader

            Dim childrenCount = VisualTreeHelper.GetChildrenCount(reference) - 1
            For i = 0 To childrenCount
                Dim child As DependencyObject = VisualTreeHelper.GetChild(reference, i)
                Dim header = TryCast(child, DataGridColumnHeader)
                If header IsNot Nothing AndAlso header.Column Is column Then
                    Return header
                End If

                header = GetHeader(column, child)

                If header IsNot Nothing Then Return header
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Depth-first search returning the first descendant of type T whose Name equals childName,
        ''' or the first T when childName is null or empty. It only descends into children that are
        ''' not T, so a named T nested inside another T is not found.
        ''' </summary>
        Public Shared Function FindChild(Of T As DependencyObject)(parent As DependencyObject, childName As String) As T
            If parent Is Nothing Then Return Nothing

            Dim foundChild As T = Nothing

            Dim childrenCount As Integer = VisualTreeHelper.GetChildrenCount(parent) - 1
            For i As Integer = 0 To childrenCount
                Dim child As DependencyObject = VisualTreeHelper.GetChild(parent, i)
                Dim typedChild As T = TryCast(child, T)

                If typedChild Is Nothing Then
                    foundChild = FindChild(Of T)(child, childName)

                    If foundChild IsNot Nothing Then Exit For
                ElseIf Not String.IsNullOrEmpty(childName) Then
                    Dim element As FrameworkElement = TryCast(child, FrameworkElement)

                    If element IsNot Nothing AndAlso element.Name = childName Then
                        foundChild = CType(child, T)
                        Exit For
                    End If
                Else
                    foundChild = CType(child, T)
                    Exit For
                End If
            Next

            Return foundChild
        End Function

    End Class
End Namespace
