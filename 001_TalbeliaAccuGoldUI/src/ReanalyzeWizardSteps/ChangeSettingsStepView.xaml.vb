' Turns a left-button release in a category list into a selection command. The click counts only
' when it landed on a ListViewItem. The command comes from a ProfileTreeViewModel found on the
' list or three Grid ancestors up.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports Obdedex.LogWrapper
Imports MahApps.Metro.Controls
Imports Talbelia.AccuGold.ViewModel

Namespace ReanalyzeWizardSteps
Public Class ChangeSettingsStepView


    Private Sub CategoriesList_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)

        ' The source may be the list while the original source is empty space or a scrollbar, so
        ' only clicks inside an item container pass.
        If SourceIsValidListViewItem(e.Source, e.OriginalSource) AndAlso
            TypeOf e.Source Is ListView Then

            Dim list = CType(e.Source, ListView)
            Dim parent As ProfileTreeViewModel = Nothing
            If list.DataContext IsNot Nothing AndAlso TypeOf list.DataContext Is ProfileTreeViewModel Then
                parent = CType(list.DataContext, ProfileTreeViewModel)
            Else
                ' Requires three nested Grid ancestors, the outermost carrying the view model;
                ' otherwise the cast or lookup throws.
                parent = CType(TreeHelper.TryFindParent(Of Grid)(TreeHelper.TryFindParent(Of Grid)(TreeHelper.TryFindParent(Of Grid)(list))).DataContext, ProfileTreeViewModel)
            End If

            parent.SelectItemCommand.Execute(list.SelectedItem)
        End If
    End Sub

    Public Function SourceIsValidListViewItem(source As ItemsControl, originalSource As DependencyObject) As Boolean
        ' Outside any item, ContainerFromElement returns Nothing, so TypeOf yields False.
        Return TypeOf ItemsControl.ContainerFromElement(source, originalSource) Is ListViewItem
    End Function
End Class
End Namespace
