' Code-behind for a data grid of session measurements, driven by a GridViewModel taken from the
' DataContext. When the view model reports a Measurements change, a loading text is shown; it is
' hidden once a binding on the grid updates its target. Selection handling scrolls the selected
' row into view and lets a column header click select that whole column. The copy command hands
' the selected cells to the view model's clipboard command, then briefly clears and restores the
' selection as a visual flash. Hiding the grid clears its cell selection, and showing it runs the
' view model's visible command.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Input
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.UI.Controls
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session

Partial Public Class SessionListView
    Inherits TrackingUserControl

    Private Shared ReadOnly Log As New Logger(GetType(SessionListView).FullName)

    ''' <summary>
    ''' WithEvents moves the PropertyChanged handler to each newly assigned view model. The field is
    ''' Nothing when the DataContext is not a GridViewModel.
    ''' </summary>
    Private WithEvents _viewModel As GridViewModel

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' This pairs with ViewModelPropertyChanged: the loading text shown there stays visible
        ' until this target-updated handler hides it.
        Binding.AddTargetUpdatedHandler(ListTabDataGrid, AddressOf OnDataGridBindingChangeFinished)

        Log.Log(LogLevel.Info, ListTabDataGrid.GetHashCode().ToString(CultureInfo.InvariantCulture))
    End Sub

    Private Sub SessionListViewDataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' A view made by a DataTemplate gets its GridViewModel after construction.
        _viewModel = TryCast(DataContext, GridViewModel)
    End Sub

    Private Sub ViewModelPropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _viewModel.PropertyChanged
        ' Only a Measurements change shows the loading text; other property changes leave it as it
        ' is.
        If DataContext IsNot Nothing AndAlso e.PropertyName = NameOf(_viewModel.Measurements) Then
            LoadingText.Visibility = Visibility.Visible
        End If
    End Sub

    Private Sub ListTabDataGridSelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ListTabDataGrid.SelectionChanged
        ScrollSelectionIntoView()
    End Sub

    Private Sub ScrollSelectionIntoView()
        If ListTabDataGrid.SelectedItem IsNot Nothing Then
            ' Passing Nothing as the column scrolls only the row into view, with no horizontal
            ' scrolling.
            ListTabDataGrid.ScrollIntoView(ListTabDataGrid.SelectedItem, Nothing)
        End If
    End Sub

    Private Sub OnDataGridBindingChangeFinished(ByVal sender As Object, ByVal e As DataTransferEventArgs)
        LoadingText.Visibility = Visibility.Hidden
    End Sub

    Private Sub Cell_DoubleClick(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        ' The message carries no data, so it does not identify the cell or row that was
        ' double-clicked.
        Messenger.Default.Send(New ChangeToMeasurementMainViewMessage())
    End Sub

    Private Sub ColumnHeader_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim header As DataGridColumnHeader = TryCast(sender, DataGridColumnHeader)
        If header IsNot Nothing Then
            ' Clearing first leaves exactly one column selected. For example, with 3 rows the grid
            ' ends with 3 cells, all in the clicked column.
            ListTabDataGrid.SelectedCells.Clear()
            header.Focus()
            For Each item In ListTabDataGrid.Items
                ListTabDataGrid.SelectedCells.Add(New DataGridCellInfo(item, header.Column))
            Next
        End If
    End Sub

    Private Sub SelectAllButton_Click(sender As Object, e As RoutedEventArgs) Handles SelectAllButton.Click
        ListTabDataGrid.Focus()
    End Sub

    Private Sub CopySelectionButton_Click(sender As Object, e As RoutedEventArgs) Handles CopySelectionButton.Click
        ListTabDataGrid.Focus()
    End Sub
    Private Sub OnListTabDataGridVisibilityChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles ListTabDataGrid.IsVisibleChanged
        ' Cell selection needs to be cleared in some cases, e.g. when navigating back from filter overview.
        ListTabDataGrid.SelectedCells.Clear()
        ' A shown grid rebuilds the rows and columns that changed while it was hidden.
        If CBool(e.NewValue) AndAlso _viewModel IsNot Nothing Then _viewModel.OnListViewIsVisibleCommand.Execute(Nothing)
    End Sub

    Private Sub SelectProfileButton_Click(sender As Object, e As RoutedEventArgs) Handles SelectProfileButton.Click
        PopupSelectProfile.IsOpen = True
    End Sub

    Private Sub EditColumnsButton_Click(sender As Object, e As RoutedEventArgs) Handles EditColumnsButton.Click
        PopupAddColumn.IsOpen = True
    End Sub

    Private Sub Copy(sender As Object, e As ExecutedRoutedEventArgs)
        ' Marking the event handled stops the command from routing on to other handlers.
        e.Handled = True
        ' This runs before FlashDataGridSelection, so the command receives the selection while it
        ' is still populated.
        _viewModel.ClipboardCopyViewModel.SelectedCopyCommand.CommandWithParameters.Execute(ListTabDataGrid.SelectedCells)
        FlashDataGridSelection()
    End Sub

    Private Sub FlashDataGridSelection()
        ' A snapshot is needed because SelectedCells is cleared next, and the cells must be
        ' re-added afterwards.
        Dim selectedItems = New List(Of DataGridCellInfo)

        For Each gridCellInfo In ListTabDataGrid.SelectedCells
            selectedItems.Add(gridCellInfo)
        Next
        ListTabDataGrid.SelectedCells.Clear()

        ' The 100 ms wait runs on a pool thread so the UI stays responsive. Dispatcher.Invoke then
        ' re-adds the cells on the UI thread, on top of any selection the user made during the
        ' wait.
        Task.Run(Sub()
                     Thread.Sleep(100)
                     Dispatcher.Invoke(Sub()
                                           For Each gci In selectedItems
                                               ListTabDataGrid.SelectedCells.Add(gci)
                                           Next
                                       End Sub)
                 End Sub)
    End Sub

    Private Sub CanCopy(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Copy is enabled only while at least one cell is selected.
        e.CanExecute = ListTabDataGrid.SelectedCells.Count <> 0
    End Sub
End Class
