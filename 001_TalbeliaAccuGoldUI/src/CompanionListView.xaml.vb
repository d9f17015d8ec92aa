' Code-behind for a WPF view that shows measurements in a data grid and handles its selection,
' copying, sizing and navigation. The constructor reads the view model from DataContext and
' attaches the grid, size and binding handlers, and Dispose detaches most of them. A loading text
' is shown when the view model raises a change for Measurements and hidden when a binding on the
' grid updates its target. Copying runs the view model's copy command on the selected cells, then
' briefly clears and restores the selection as visual feedback.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Threading
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session


Public NotInheritable Class CompanionListView
    Implements IDisposable

    Private Shared ReadOnly Log As New Logger(GetType(CompanionListView).FullName)

    Private _viewModel As GridViewModel

    Private _isDisposed As Boolean

    Sub New()
        InitializeComponent()

        ' DataContext is read only once, right after InitializeComponent; if it is not a
        ' GridViewModel at that point, _viewModel stays Nothing and no property-changed handler is
        ' attached.
        _viewModel = TryCast(DataContext, GridViewModel)

        If _viewModel IsNot Nothing Then AddHandler _viewModel.PropertyChanged, AddressOf ViewModelPropertyChanged

        AddHandler CompanionDataGrid.SelectionChanged, AddressOf ListTabDataGridSelectionChanged
        AddHandler CompanionDataGrid.IsVisibleChanged, AddressOf ListTabDataGridVisibilityChanged

        AddHandler SizeChanged, AddressOf CompanionListViewSizeChanged
        ' WPF raises TargetUpdated only for bindings that set NotifyOnTargetUpdated, so the
        ' loading text is hidden only when such a binding on the grid pushes a value.
        Binding.AddTargetUpdatedHandler(CompanionDataGrid, AddressOf OnDataGridBindingChangeFinished)

        Log.Log(LogLevel.Trace, CompanionDataGrid.GetHashCode().ToString(CultureInfo.InvariantCulture))
    End Sub

    Private Sub ViewModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        ' NameOf yields just "Measurements", which is the plain property name carried in
        ' PropertyChangedEventArgs.
        If DataContext IsNot Nothing AndAlso e.PropertyName = NameOf(_viewModel.Measurements) Then
            LoadingText.Visibility = Visibility.Visible
        End If
    End Sub

    Private Sub ListTabDataGridSelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ScrollSelectionIntoView()
    End Sub

    Private Sub ListTabDataGridVisibilityChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        ' Clearing on every visibility change means a selection does not survive hiding and
        ' reshowing the grid.
        CompanionDataGrid.SelectedCells.Clear()
    End Sub

    Private Sub ScrollSelectionIntoView()
        ' Passing Nothing as the column scrolls only to the selected item's row.
        If CompanionDataGrid.SelectedItem IsNot Nothing Then CompanionDataGrid.ScrollIntoView(CompanionDataGrid.SelectedItem, Nothing)
    End Sub

    Private Sub OnDataGridBindingChangeFinished(sender As Object, e As DataTransferEventArgs)
        LoadingText.Visibility = Visibility.Hidden
    End Sub

    Private Sub Cell_DoubleClick(sender As Object, e As MouseButtonEventArgs)
        Messenger.Default.Send(New ChangeToMeasurementMainViewMessage)
    End Sub

    Private Sub ColumnHeader_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Selects the whole column under the clicked header: the grid's cells are cleared first so
        ' only this column stays selected, and one cell is then added per item, so a grid with 5
        ' items ends with 5 selected cells.
        Dim header As DataGridColumnHeader = TryCast(sender, DataGridColumnHeader)
        If header IsNot Nothing Then
            CompanionDataGrid.SelectedCells.Clear()
            header.Focus()
            For Each item In CompanionDataGrid.Items
                CompanionDataGrid.SelectedCells.Add(New DataGridCellInfo(item, header.Column))
            Next
        End If
    End Sub

    Private Sub SelectAllButton_Click(sender As Object, e As RoutedEventArgs) Handles SelectAllButton.Click
        CompanionDataGrid.Focus()
    End Sub

    Private Sub CopySelectionButton_Click(sender As Object, e As RoutedEventArgs) Handles CopySelectionButton.Click
        CompanionDataGrid.Focus()
    End Sub

    Private Sub Copy(sender As Object, e As ExecutedRoutedEventArgs)
        ' Marking the command handled stops it from routing further up the element tree.
        e.Handled = True
        _viewModel.ClipboardCopyViewModel.SelectedCopyCommand.CommandWithParameters.Execute(CompanionDataGrid.SelectedCells)

        FlashDataGridSelection()
    End Sub

    Private Sub FlashDataGridSelection()
        ' The cells are copied to a list first because SelectedCells is cleared next and would
        ' otherwise lose them.
        Dim copyMemory = New List(Of DataGridCellInfo)
        For Each cell In CompanionDataGrid.SelectedCells
            copyMemory.Add(cell)
        Next

        CompanionDataGrid.SelectedCells.Clear()

        ' A pool thread waits 100 ms, then re-adds the cells through Dispatcher.Invoke, because
        ' the grid's SelectedCells may only be changed on the UI thread.
        Task.Run(Sub()
                     System.Threading.Thread.Sleep(100)
                     Dispatcher.Invoke(Sub()
                                           For Each cell In copyMemory
                                               CompanionDataGrid.SelectedCells.Add(cell)
                                           Next
                                       End Sub)
                 End Sub)
    End Sub

    Private Sub CanCopy(sender As Object, e As CanExecuteRoutedEventArgs)
        ' With no selected cells, the copy command is disabled.
        e.CanExecute = CompanionDataGrid.SelectedCells.Count <> 0
    End Sub

    Private Sub CompanionListViewSizeChanged(sender As Object, e As SizeChangedEventArgs)
        ' With a new height of 210 the view enters SmallHeightState, and with 211 it enters
        ' DefaultState; passing False switches state without transitions.
        If e.NewSize.Height <= 210 Then
            VisualStateManager.GoToState(Me, "SmallHeightState", False)
        Else
            VisualStateManager.GoToState(Me, "DefaultState", False)
        End If
    End Sub

    Protected Sub Dispose(disposing As Boolean)
        ' _isDisposed is set even when disposing is False, so any later call does nothing.
        If Not _isDisposed Then
            If (disposing) Then
                DataContext = Nothing

                If _viewModel IsNot Nothing Then

                    RemoveHandler _viewModel.PropertyChanged, AddressOf ViewModelPropertyChanged
                    _viewModel = Nothing
                End If

                RemoveHandler CompanionDataGrid.SelectionChanged, AddressOf ListTabDataGridSelectionChanged
                RemoveHandler CompanionDataGrid.IsVisibleChanged, AddressOf ListTabDataGridVisibilityChanged

                RemoveHandler SizeChanged, AddressOf CompanionListViewSizeChanged

                Log.Log(LogLevel.Trace, CompanionDataGrid.GetHashCode() & " Disposed")
            End If
        End If
        _isDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
