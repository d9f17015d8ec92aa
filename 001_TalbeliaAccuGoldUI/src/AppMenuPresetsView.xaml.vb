' Handles mouse wheel scrolling and item clicks on the presets categories list. The wheel handler
' scrolls the sending scroll viewer by the raw wheel delta. A left-button release on a list item
' passes the list's selected item to the select command of a profile tree view model. That view
' model comes from the list's data context, or otherwise from the application-wide locator
' resource.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Talbelia.AccuGold.ViewModel

Public Class AppMenuPresetsView

    Private Sub CategoriesList_PreviewMouseWheel(ByVal sender As Object, ByVal e As MouseWheelEventArgs)
        Dim scrollViewer As ScrollViewer = CType(sender, ScrollViewer)
        ' Subtracting the delta scrolls up when the delta is positive; for example, an offset of
        ' 200 with a delta of 120 becomes 80. Marking the event handled stops the wheel event from
        ' being routed any further.
        scrollViewer.ScrollToVerticalOffset(scrollViewer.VerticalOffset - e.Delta)
        e.Handled = True
    End Sub

    Private Sub CategoriesList_PreviewMouseLeftButtonUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        ' Only releases that land inside a ListViewItem count, so a click on blank list space
        ' selects nothing.
        If SourceIsValidListViewItem(CType(e.Source, ItemsControl), CType(e.OriginalSource, DependencyObject)) AndAlso TypeOf e.Source Is ListView Then
            Dim listView As ListView = CType(e.Source, ListView)
            Dim treeViewModel As ProfileTreeViewModel
            If listView.DataContext IsNot Nothing AndAlso TypeOf listView.DataContext Is ProfileTreeViewModel Then
                treeViewModel = CType(listView.DataContext, ProfileTreeViewModel)
            Else
                treeViewModel = CType(Application.Current.Resources("ViewModelLocator"), ViewModelLocator).PresetsViewModel.ProfileTreeViewModel
            End If
            treeViewModel.SelectItemCommand.Execute(listView.SelectedItem)
        End If
    End Sub

    ''' <summary>
    ''' ContainerFromElement walks up from the clicked element to the item container that the source
    ''' owns, and it returns Nothing when the click falls outside every item.
    ''' </summary>
    Public Function SourceIsValidListViewItem(ByVal source As ItemsControl, ByVal originalSource As DependencyObject) As Boolean
        Return TypeOf ItemsControl.ContainerFromElement(source, originalSource) Is ListViewItem
    End Function

End Class
