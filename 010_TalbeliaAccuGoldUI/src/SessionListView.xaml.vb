Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.UI.Controls
Imports Talbelia.AccuGold.ViewModel.Messages.ClipboardCopy
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session

Public Class SessionListView
    Private Shared ReadOnly Log As New Logger(GetType(SessionListView).FullName)

    ''' <summary>
    ''' Get or Set the Viewmodel
    ''' </summary>
    ''' <remarks>
    ''' Workaround: can't use DataContext
    ''' </remarks>
    Private WithEvents _viewModel As GridViewModel


    ''' <summary>
    ''' Sets up the datacontext, defines listeners for binding changes and updates the colum editor hint visibility
    ''' </summary>
    ''' <remarks>
    ''' Binding.AddTargetUpdatedHandler ensures that the binding updates are properly recognised
    ''' </remarks>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Read once, right after InitializeComponent. A DataContext that is assigned or inherited
        ' later is not picked up, and the WithEvents field then stays Nothing.
        Me._viewModel = TryCast(DataContext, GridViewModel)

        ' TargetUpdated is raised only for bindings that set NotifyOnTargetUpdated. It is what
        ' hides LoadingText again after Measurements changes.
        System.Windows.Data.Binding.AddTargetUpdatedHandler(ListTabDataGrid, AddressOf OnDataGridBindingChangeFinished)

        ' Add any initialization after the InitializeComponent() call.
        Log.Log(LogLevel.Info, ListTabDataGrid.GetHashCode().ToString(CultureInfo.InvariantCulture))
        ' Sets the hint before any binding update has arrived.
        UpdateColumnEditorVisibility()
    End Sub

    ''' <summary>
    ''' Updates the visibility of the column editor hint, depending on the value of this.ListTabDataGrid.Items.Count
    ''' </summary>
    Private Sub UpdateColumnEditorVisibility()
        ' Hidden rather than Collapsed, so the hint keeps its layout space.
        If Me.ListTabDataGrid.Items.Count = 0 Then
            Me.ColumnEditorHint.Visibility = Windows.Visibility.Visible
        Else
            Me.ColumnEditorHint.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    Private Sub ViewModelPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Handles _viewModel.PropertyChanged
        ' A new Measurements value shows the loading text and hides the hint until
        ' OnDataGridBindingChangeFinished runs.
        If DataContext IsNot Nothing AndAlso e.PropertyName = "Measurements" Then
            LoadingText.Visibility = Windows.Visibility.Visible
            Me.ColumnEditorHint.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    Private Sub ListTabDataGridSelectionChanged(sender As Object,
                                                e As Windows.Controls.SelectionChangedEventArgs) _
        Handles ListTabDataGrid.SelectionChanged
        ScrollSelectionIntoView()
    End Sub

    Private Sub ScrollSelectionIntoView()
        If Me.ListTabDataGrid.SelectedItem IsNot Nothing Then
            ' A column of Nothing scrolls only vertically to the row and leaves the horizontal
            ' position unchanged.
            Me.ListTabDataGrid.ScrollIntoView(Me.ListTabDataGrid.SelectedItem, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Handles the change of a target in the bindings
    ''' </summary>
    ''' <param name="sender">The object that raised the event</param>
    ''' <param name="e">The argument of the propery changed event</param>
    ''' <remarks>
    ''' Note: The LoadingText is not visible by default, but becomes visible as the first binding is updated
    ''' </remarks>
    Private Sub OnDataGridBindingChangeFinished(sender As Object, e As Windows.Data.DataTransferEventArgs)
        ' Undoes the LoadingText set in ViewModelPropertyChanged.
        Me.LoadingText.Visibility = Windows.Visibility.Hidden

        UpdateColumnEditorVisibility()
    End Sub

    ''' <summary>
    ''' Event handler for the DoubleClick event of a cell
    ''' </summary>
    ''' <param name="sender">The cell</param>
    ''' <param name="e">Undefined</param>
    ''' <remarks>This entire procedure can be commented out if the behaviour on mouse clicks should be completely undefined</remarks>
    Private Sub Cell_DoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' The message carries no data; the clicked cell is not passed on.
        Messenger.Default.Send(New ChangeToMeasurementMainViewMessage())
    End Sub

    ''' <summary>
    ''' Selects the entire column on header left mouse click
    ''' </summary>
    ''' <param name="sender">The header of the column. Will be cast to a DataGridColumnHeader object.</param>
    ''' <param name="e">Undefined</param>
    Private Sub ColumnHeader_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim dgrHeader = TryCast(sender, DataGridColumnHeader)
        If dgrHeader IsNot Nothing Then
            ' Cleared first, so a header click replaces the selection instead of extending it.
            Me.ListTabDataGrid.SelectedCells.Clear()
            dgrHeader.Focus()

            ' One cell per item in the clicked column. With no items, the selection stays empty.
            For Each item In Me.ListTabDataGrid.Items
                Me.ListTabDataGrid.SelectedCells.Add(New DataGridCellInfo(item, dgrHeader.Column))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Select all columns
    ''' </summary>
    ''' <remarks>
    ''' The header context menu will cause a column to be selected when clicked.
    ''' Remove the focus from the header and give it to the datagrid to prevent that.
    ''' </remarks>
    Private Sub SelectAllButton_Click(sender As Object, e As Windows.RoutedEventArgs) _
        Handles SelectAllButton.Click
        Me.ListTabDataGrid.Focus()
    End Sub

    Private Sub CopySelectionButton_Click(sender As Object, e As Windows.RoutedEventArgs) _
        Handles CopySelectionButton.Click
        ' Takes focus back to the grid for the same reason as SelectAllButton_Click.
        Me.ListTabDataGrid.Focus()
    End Sub

    ''' <summary>
    ''' Clear the datagrid selection whenever the datagrid is not meant to be visible (e.g. active) anyway.
    ''' </summary>
    Private Sub OnListTabDataGridVisibilityChanged(sender As Object,
                                                   e As DependencyPropertyChangedEventArgs) _
        Handles ListTabDataGrid.IsVisibleChanged
        ' IsVisibleChanged fires on both hide and show, so the selection is cleared either way.
        Me.ListTabDataGrid.SelectedCells.Clear()
    End Sub

    Private Sub Copy(sender As Object, e As Windows.Input.ExecutedRoutedEventArgs)
        ' Marks the routed Copy command as handled so that no other handler also runs it.
        e.Handled = True
        ' Must run before FlashDataGridSelection, which empties SelectedCells for 100 ms.
        Me._viewModel.ClipboardCopyViewModel.SelectedCopyCommand.CommandWithParameters.Execute(
            Me.ListTabDataGrid.SelectedCells)
        FlashDataGridSelection()
    End Sub

    Private Sub FlashDataGridSelection()
        ' Snapshot the cells, because the live collection is cleared just below.
        Dim cells As New List(Of DataGridCellInfo)
        For Each dataGridCellInfo In Me.ListTabDataGrid.SelectedCells
            cells.Add(dataGridCellInfo)
        Next

        Me.ListTabDataGrid.SelectedCells.Clear()

        ' The wait runs off the UI thread. Re-adding goes through the Dispatcher because
        ' SelectedCells belongs to the UI thread. Cells the user selects during those 100 ms are
        ' kept, and the old ones are added to them.
        Task.Run(Sub()
                     Threading.Thread.Sleep(100)
                     Me.Dispatcher.Invoke(Sub()
                                              For Each dataGridCellInfo In cells
                                                  Me.ListTabDataGrid.SelectedCells.Add(dataGridCellInfo)
                                              Next
                                          End Sub)

                 End Sub)
    End Sub

    ''' <summary>
    ''' The copy binding can always execute if there's at least one cell to copy.
    ''' </summary>
    Private Sub CanCopy(sender As Object, e As Windows.Input.CanExecuteRoutedEventArgs)
        ' An empty selection disables the copy command.
        e.CanExecute = (Me.ListTabDataGrid.SelectedCells.Count <> 0)
    End Sub

    Private Sub ChangeCopySelectionModeButton_SelectionChanged(sender As Object,
                                                               e As SelectionChangedEventArgs) _
        Handles ChangeCopySelectionModeButton.SelectionChanged
        ' The ComboBox can raise SelectionChanged while InitializeComponent is still running,
        ' before the grid field is set. Choosing a format re-copies the current selection in that
        ' format at once.
        If Me.ListTabDataGrid IsNot Nothing AndAlso Me.ListTabDataGrid.SelectedCells.Count <> 0 Then
            Me._viewModel.ClipboardCopyViewModel.SelectedCopyCommand.CommandWithParameters.Execute(
                Me.ListTabDataGrid.SelectedCells)
            FlashDataGridSelection()
        End If
    End Sub
End Class
