Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports Talbelia.AccuGold.ViewModel

Public Class ProfileTreeFolderControl
    Inherits UserControl

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The sender must be a ScrollViewer or the cast fails. Marking the event handled stops the
    ''' inner control from also scrolling, so each wheel step moves the offset by exactly Delta, for
    ''' example 120 per notch.
    ''' </summary>
    Private Sub ListView_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)
        Dim scv As ScrollViewer = DirectCast(sender, ScrollViewer)
        scv.ScrollToVerticalOffset(scv.VerticalOffset - e.Delta)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The selection command runs on button release, after the ListView has already updated
    ''' SelectedItem on button press.
    ''' </summary>
    Private Sub TreeList_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        ' Releases over empty space or the scrollbar are not inside a ListViewItem and are
        ' ignored.
        If SourceIsValidListViewItem(CType(e.Source, ItemsControl), CType(e.OriginalSource, DependencyObject)) AndAlso TypeOf e.Source Is ListView Then
            Dim listView = CType(e.Source, ListView)
            If Not listView.DataContext Is Nothing AndAlso TypeOf listView.DataContext Is ProfileTreeViewModel Then

                Dim viewModel As ProfileTreeViewModel = CType(listView.DataContext, ProfileTreeViewModel)
                viewModel.SelectItemCommand.Execute(listView.SelectedItem)
            End If
        End If
    End Sub

    Public Function SourceIsValidListViewItem(source As ItemsControl, originalSource As DependencyObject) As Boolean
        ' ContainerFromElement returns Nothing when the element is outside any item container, and
        ' the type test is then False.
        Return TypeOf ItemsControl.ContainerFromElement(source, originalSource) Is ListViewItem
    End Function

    ''' <summary>
    ''' Expands the currently selected expander and collapses all others in the list.
    ''' </summary>
    Private Sub Expander_Expanded(sender As Object, e As RoutedEventArgs)
        Dim currentExpander As Expander = CType(sender, Expander)

        ' Setting IsExpanded to False raises Collapsed rather than Expanded, so this loop does not
        ' re-enter. Only expanders currently in the visual tree are reached.
        For Each child As Expander In FindVisualChildren(Of Expander)(TreeList)
            If TypeOf child Is Expander Then
                If child IsNot currentExpander Then
                    child.IsExpanded = False
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Recursively searches the visual tree and returns a list of all the children of a certain type
    ''' </summary>
    ''' <typeparam name="T">The type of child element to find</typeparam>
    ''' <param name="depObj">The parent DependencyObject</param>
    ''' <returns>A list of elements that are the requested type</returns>
    Private Shared Function FindVisualChildren(Of T As DependencyObject)(ByVal depObj As DependencyObject) As IEnumerable(Of T)
        Dim items As List(Of T) = New List(Of T)
        If Not (depObj Is Nothing) Then
            ' Depth-first, with each parent listed before its descendants. Matches are also
            ' searched, so nested elements are included. Nothing as the root gives an empty list.
            For i As Integer = 0 To VisualTreeHelper.GetChildrenCount(depObj) - 1
                Dim child As DependencyObject = VisualTreeHelper.GetChild(depObj, i)
                If Not (child Is Nothing) AndAlso TypeOf child Is T Then
                    items.Add(CType(child, T))
                End If

                For Each element As T In FindVisualChildren(Of T)(child)
                    items.Add(element)
                Next
            Next
        End If

        Return items
    End Function
End Class
