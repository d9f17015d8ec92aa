' Scrolls the category ScrollViewer by raw wheel delta and, on left-button release over a list
' item, sends the selected item to a tree view model's select command.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Talbelia.AccuGold.UI.Controls
Imports Talbelia.AccuGold.ViewModel

Partial Public Class ProfileLibraryView
    Inherits TrackingUserControl

    Private Sub CategoriesList_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)
        Dim scv As ScrollViewer = CType(sender, ScrollViewer)
        ' Positive delta (wheel forward) moves toward the top: offset 300 with delta 120 becomes
        ' 180.
        scv.ScrollToVerticalOffset(scv.VerticalOffset - e.Delta)
        e.Handled = True
    End Sub

    Private Sub CategoriesList_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        If SourceIsValidListViewItem(e.Source, e.OriginalSource) AndAlso TypeOf e.Source Is ListView Then
            Dim category As ListView = CType(e.Source, ListView)
            Dim vm As ProfileTreeViewModel
            If (category.DataContext IsNot Nothing AndAlso TypeOf category.DataContext Is ProfileTreeViewModel) Then
                vm = DirectCast(category.DataContext, ProfileTreeViewModel)
            Else
                ' Fallback: the presets tree view model from the application's ViewModelLocator
                ' resource.
                vm = CType(Application.Current.Resources("ViewModelLocator"), ViewModelLocator).PresetsViewModel.ProfileTreeViewModel
            End If
            vm.SelectItemCommand.Execute(category.SelectedItem)
        End If

    End Sub

    Public Function SourceIsValidListViewItem(source As ItemsControl, originalSource As DependencyObject) As Boolean
        ' True only when the clicked element lies inside a ListViewItem of source, so releases on
        ' empty list space do nothing.
        Return TypeOf ItemsControl.ContainerFromElement(source, originalSource) Is ListViewItem
    End Function
End Class
