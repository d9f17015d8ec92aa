Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Input
Imports GalaSoft.MvvmLight.Messaging

Public NotInheritable Class CompanionListView : Implements IDisposable

    Private Shared ReadOnly Log As Logger = New Logger(GetType(CompanionListView).FullName)

    Private _viewModel As GridViewModel

    Private _isDisposed As Boolean

    Public Sub New()
        InitializeComponent()

        ' Cache the ViewModel on the View.
        Me._viewModel = TryCast(DataContext, GridViewModel)
        ' Only the DataContext present right after InitializeComponent is cached. A DataContext
        ' set later is not picked up.
        If Me._viewModel IsNot Nothing Then AddHandler Me._viewModel.PropertyChanged, AddressOf ViewModelPropertyChanged

        AddHandler CompanionDataGrid.SelectionChanged, AddressOf ListTabDataGridSelectionChanged
        AddHandler CompanionDataGrid.IsVisibleChanged, AddressOf ListTabDataGridVisibilityChanged
        AddHandler SizeChanged, AddressOf CompanionListViewSizeChanged
        Binding.AddTargetUpdatedHandler(CompanionDataGrid, AddressOf OnDataGridBindingChangeFinished)

        Log.Log(LogLevel.Cache, CompanionDataGrid.GetHashCode().ToString(System.Globalization.CultureInfo.InvariantCulture)) ' This is just to check if initialization is called only once and if something is disposed incorrectly.
    End Sub

    Private Sub ViewModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        If DataContext Is Nothing Then Return
        ' Show the loading note when the Measurements list is replaced.
        ' OnDataGridBindingChangeFinished hides it again.
        If e.PropertyName = NameOf(_viewModel.Measurements) Then
            ' When a new gridView is loaded display a loading text
            LoadingText.Visibility = Visibility.Visible
        End If
    End Sub

    Private Sub ListTabDataGridSelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ScrollSelectionIntoView()
    End Sub

    Private Sub ListTabDataGridVisibilityChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        ' Drop the selection whenever the grid is shown or hidden, so a copy never picks up cells
        ' from an earlier display.
        CompanionDataGrid.SelectedCells.Clear()
    End Sub

    Private Sub ScrollSelectionIntoView()
        If CompanionDataGrid.SelectedItem Is Nothing Then Return
        CompanionDataGrid.ScrollIntoView(CompanionDataGrid.SelectedItem, Nothing)
    End Sub

    Private Sub OnDataGridBindingChangeFinished(sender As Object, e As DataTransferEventArgs)
        LoadingText.Visibility = Visibility.Hidden
    End Sub

    Private Sub Cell_DoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' Change to measurement view
        Messenger.[Default].Send(New ChangeToMeasurementMainViewMessage())
    End Sub

    ' select all cells of column when clicking its header

    Private Sub ColumnHeader_Click(sender As Object, e As RoutedEventArgs)
        Dim columnHeader As DataGridColumnHeader = TryCast(sender, DataGridColumnHeader)

        If columnHeader IsNot Nothing Then
            ' Clear first so a header click replaces the selection instead of extending it.
            CompanionDataGrid.SelectedCells.Clear()
            columnHeader.Focus()

            ' Add one cell per row for the clicked column. With no rows, the selection stays
            ' empty.
            For Each item As Object In CompanionDataGrid.Items
                CompanionDataGrid.SelectedCells.Add(New DataGridCellInfo(item, columnHeader.Column))
            Next
        End If
    End Sub

    Private Sub SelectAllButton_Click(sender As Object, e As RoutedEventArgs) Handles SelectAllButton.Click
        CompanionDataGrid.Focus()
    End Sub

    Private Sub CopySelectionButton_Click(sender As Object, e As RoutedEventArgs) Handles CopySelectionButton.Click
        CompanionDataGrid.Focus()
    End Sub

    'ctrl + c to copy selection
    Private Sub Copy(sender As Object, e As ExecutedRoutedEventArgs)
        ' Mark the command handled so Copy does not route on past the grid.
        e.Handled = True
        ' This requires _viewModel, which is only set when the DataContext was a GridViewModel at
        ' construction. The argument is the live selection, so it must run before the flash clears
        ' it.
        _viewModel.ClipboardCopyViewModel.SelectedCopyCommand.CommandWithParameters.Execute(CompanionDataGrid.SelectedCells)
        FlashDataGridSelection()
    End Sub

    Private Sub FlashDataGridSelection()
        ' Snapshot the selection first, because SelectedCells is the live collection and the Clear
        ' below would empty it.
        Dim selection As New List(Of DataGridCellInfo)

        For Each cell As DataGridCellInfo In CompanionDataGrid.SelectedCells
            selection.Add(cell)
        Next

        CompanionDataGrid.SelectedCells.Clear()

        ' Wait 100 ms off the UI thread, then restore the saved cells through the Dispatcher. The
        ' grid may only be changed on the UI thread, and the short gap with nothing selected makes
        ' the copied cells flash.
        Task.Run(Sub()
                     System.Threading.Thread.Sleep(100)
                     Dispatcher.Invoke(Sub()
                                           For Each cell As DataGridCellInfo In selection
                                               CompanionDataGrid.SelectedCells.Add(cell)
                                           Next
                                       End Sub)
                 End Sub)
    End Sub

    Private Sub CanCopy(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Copy is disabled while no cell is selected.
        e.CanExecute = CompanionDataGrid.SelectedCells.Count <> 0
    End Sub

    Private Sub CompanionListViewSizeChanged(sender As Object, e As SizeChangedEventArgs)
        ' At a height of 210 or less (e.g. 210, but not 211), SmallHeightState animates the grid's
        ' MaxHeight to 150 over 0.2 s. DefaultState drops that animation again.
        If e.NewSize.Height <= 210 Then
            VisualStateManager.GoToState(Me, "SmallHeightState", False)
        Else
            VisualStateManager.GoToState(Me, "DefaultState", False)
        End If
    End Sub

#Region "IDisposable"

    ''' <summary>
    ''' Implementation of the Dispose pattern.
    ''' </summary>
    ''' <param name="disposing">Indicates if Dispose has been called by the user or by the system.</param>
    ''' <remarks>Most of information about the Dispose pattern can be found here:
    ''' http://msdn.microsoft.com/en-us/library/fs2xkftw.aspx
    ''' http://www.codeproject.com/KB/cpp/idisposable.aspx</remarks>
    Protected Sub Dispose(disposing As Boolean)
        ' Repeated Dispose calls do nothing.
        If _isDisposed Then Return

        If disposing Then
            ' Dispose managed resources.
            DataContext = Nothing

            If _viewModel IsNot Nothing Then
                RemoveHandler _viewModel.PropertyChanged, AddressOf ViewModelPropertyChanged
                _viewModel = Nothing
            End If
            RemoveHandler CompanionDataGrid.SelectionChanged, AddressOf ListTabDataGridSelectionChanged
            RemoveHandler CompanionDataGrid.IsVisibleChanged, AddressOf ListTabDataGridVisibilityChanged
            RemoveHandler Me.SizeChanged, AddressOf CompanionListViewSizeChanged
            Log.Log(LogLevel.Cache, CompanionDataGrid.GetHashCode() & " Disposed") 'This is just to check if the object was correctly disposed.
        End If

        ' Dispose unmanaged resources if any.

        _isDisposed = True
    End Sub

    ''' <summary>
    ''' The Dispose method is called by the user to release resources.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
