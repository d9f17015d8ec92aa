' Splits a source collection into pages of a fixed size and exposes the items of the current page,
' page numbers and four navigation commands. The page count is recomputed whenever a source is
' set, in the constructor or in UpdateSourceList, and the current page is pulled back into range
' if the source shrank. Each navigation command sets CurrentPageIndex and then calls LoadPage,
' which rebuilds Items and raises the change notifications the view needs. CurrentPageIndex counts
' from 0, while CurrentPage counts from 1 for display.
Imports System.Collections.ObjectModel
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command

Namespace ViewModels

    ''' <summary>
    ''' Paged list provider, manages the source list and allows fetching of a page identified by its index.
    ''' </summary>
    ''' <typeparam name="T">Any Type.</typeparam>
    Public Class PagedListViewModel(Of T)
        Inherits ViewModelBase
        Implements IPagedListViewModel(Of T)

#Region "private fields"
        ''' <summary>
        ''' Never 0, because the constructor replaces 0 with 1.
        ''' </summary>
        Private ReadOnly _pageSize As Integer
        Private _currentPageIndex As Integer
        Private _totalPageCount As Integer
        ''' <summary>
        ''' Holds only the slice for the current page and is replaced on every LoadPage.
        ''' </summary>
        Private _items As ICollection(Of T)
        ''' <summary>
        ''' Edits made to this collection are not picked up until UpdateSourceList is called.
        ''' </summary>
        Private _itemsSource As ICollection(Of T)
        Private ReadOnly _dispatcherHelper As IAmADispatcherHelper

#End Region

        Public ReadOnly Property Items As ICollection(Of T) Implements IPagedListViewModel(Of T).Items
            Get
                Return _items
            End Get
        End Property

        Public ReadOnly Property ShowPageControl As Boolean Implements IPagedListViewModel(Of T).ShowPageControl
            Get
                ' With a single page, e.g. 7 items at page size 10, the paging controls are
                ' hidden.
                Return TotalPageCount > 1
            End Get
        End Property


        Public ReadOnly Property CurrentPage As Integer Implements IPagedListViewModel(Of T).CurrentPage
            Get
                ' Index 0 is shown as page 1.
                Return _currentPageIndex + 1
            End Get
        End Property

        Public Property CurrentPageIndex As Integer Implements IPagedListViewModel(Of T).CurrentPageIndex
            Get
                Return _currentPageIndex
            End Get
            Set(value As Integer)
                ' The setter does not reload Items; callers must call LoadPage after it, as the
                ' command handlers do. CanExecute is raised again so the buttons enable or
                ' disable.
                [Set](NameOf(CurrentPageIndex), _currentPageIndex, value, False)
                ShowFirstPageCommand.RaiseCanExecuteChanged()
                ShowLastPageCommand.RaiseCanExecuteChanged()
                ShowNextPageCommand.RaiseCanExecuteChanged()
                ShowPreviousPageCommand.RaiseCanExecuteChanged()
            End Set
        End Property

        Public Property TotalPageCount As Integer Implements IPagedListViewModel(Of T).TotalPageCount
            Get
                Return _totalPageCount
            End Get
            Set(value As Integer)
                ' ShowPageControl depends on this value, so its change is raised here as well.
                [Set](NameOf(TotalPageCount), _totalPageCount, value, False)
                RaisePropertyChanged(NameOf(ShowPageControl))
                ShowFirstPageCommand.RaiseCanExecuteChanged()
                ShowLastPageCommand.RaiseCanExecuteChanged()
                ShowNextPageCommand.RaiseCanExecuteChanged()
                ShowPreviousPageCommand.RaiseCanExecuteChanged()
            End Set
        End Property


        Public ReadOnly Property IsFirstPage As Boolean Implements IPagedListViewModel(Of T).IsFirstPage
            Get
                Return _currentPageIndex = 0
            End Get
        End Property
        Public ReadOnly Property IsLastPage As Boolean Implements IPagedListViewModel(Of T).IsLastPage
            Get
                ' Compares the 1-based page with the count, e.g. index 2 of 3 pages gives page 3,
                ' which is the last.
                Return CurrentPage = TotalPageCount
            End Get
        End Property


#Region "Commands"

        Public ReadOnly Property ShowFirstPageCommand As RelayCommand Implements IPagedListViewModel(Of T).ShowFirstPageCommand
        Public ReadOnly Property ShowPreviousPageCommand As RelayCommand Implements IPagedListViewModel(Of T).ShowPreviousPageCommand
        Public ReadOnly Property ShowNextPageCommand As RelayCommand Implements IPagedListViewModel(Of T).ShowNextPageCommand
        Public ReadOnly Property ShowLastPageCommand As RelayCommand Implements IPagedListViewModel(Of T).ShowLastPageCommand
#End Region


#Region "ctor"

        Public Sub New(ByRef source As ICollection(Of T),
                       messenger As GalaSoft.MvvmLight.Messaging.IMessenger,
                       pageSize As Integer)
            MyBase.New(messenger)
            _itemsSource = source
            ' Replacing a page size of 0 keeps the Mod and \ operations in
            ' RefreshOnSourceListUpdate from dividing by zero.
            _pageSize = If(pageSize = 0, 1, pageSize)
            _currentPageIndex = 0

            ' First and Previous are enabled only above index 0; Next and Last only below
            ' TotalPageCount - 1, e.g. both are disabled at index 2 of 3 pages.
            ShowFirstPageCommand = New RelayCommand(AddressOf OnShowFirstPage, Function() CurrentPageIndex > 0)
            ShowLastPageCommand = New RelayCommand(AddressOf OnShowLastPage, Function() CurrentPageIndex < TotalPageCount - 1)
            ShowNextPageCommand = New RelayCommand(AddressOf OnShowNextPage, Function() CurrentPageIndex < TotalPageCount - 1)
            ShowPreviousPageCommand = New RelayCommand(AddressOf OnShowPreviousPage, Function() CurrentPageIndex > 0)

            'If the source list is updated, update the page list
            RefreshOnSourceListUpdate()
        End Sub
#End Region

#Region "methods"

        Public Sub UpdateSourceList(source As ICollection(Of T)) Implements IPagedListViewModel(Of T).UpdateSourceList
            _itemsSource = source

            RefreshOnSourceListUpdate()
        End Sub

        Private Sub RefreshOnSourceListUpdate()

            ''The source list was updated, compute total number of pages
            Dim queryResultCount = _itemsSource.Count

            ' This rounds up: 25 items at size 10 gives 25 Mod 10 = 5, so 2 + 1 = 3 pages; 20
            ' items give exactly 2.
            If queryResultCount Mod _pageSize = 0 Then
                TotalPageCount = queryResultCount \ _pageSize
            Else
                TotalPageCount = (queryResultCount \ _pageSize) + 1
            End If

            ' An empty source would give 0 pages; 1 is used instead, so one empty page is shown
            ' and IsLastPage stays True.
            If _totalPageCount = 0 Then
                TotalPageCount = 1
            End If

            ' If the source shrank, the index moves to the last page, e.g. from page 3 to index 1
            ' when 12 items remain at size 10.
            If CurrentPage > _totalPageCount Then
                CurrentPageIndex = _totalPageCount - 1
            End If

            LoadPage()
        End Sub

        Private Sub LoadPage()
            ' Index 2 at size 10 skips 20 items and takes up to 10, so the last page may hold
            ' fewer.
            Dim skipUpTo As Integer = CurrentPageIndex * _pageSize
            ' Copies the source to a list before slicing it.
            Dim list = _itemsSource.ToList()

            '' take only a subset of the result
            _items = New Collection(Of T)(list.Skip(skipUpTo).
             Take(_pageSize).
             ToList())

            ' All page-dependent properties are raised together, since LoadPage is the only place
            ' Items changes.
            RaisePropertyChanged(NameOf(CurrentPage))
            RaisePropertyChanged(NameOf(TotalPageCount))
            RaisePropertyChanged(NameOf(IsFirstPage))
            RaisePropertyChanged(NameOf(IsLastPage))
            RaisePropertyChanged(NameOf(Items))
        End Sub
#End Region

#Region "Command Implementations"
        Private Sub OnShowLastPage()
            CurrentPageIndex = TotalPageCount - 1
            LoadPage()
        End Sub

        Private Sub OnShowNextPage()
            CurrentPageIndex = CurrentPageIndex + 1
            LoadPage()
        End Sub

        Private Sub OnShowPreviousPage()
            CurrentPageIndex = CurrentPageIndex - 1
            LoadPage()
        End Sub

        Private Sub OnShowFirstPage()
            CurrentPageIndex = 0
            LoadPage()
        End Sub
#End Region

    End Class

End Namespace
