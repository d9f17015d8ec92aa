' Paged view over a collection of T that exposes the page position and total page count,
' first-page and last-page flags, whether paging controls appear, the shown items, and relay
' commands for the first, previous, next and last page. UpdateSourceList hands over a new
' underlying collection.
Imports System.Collections.Generic
Imports GalaSoft.MvvmLight.Command

Namespace ViewModels.AppMenu

  Public Interface IPagedListViewModel(Of T)

    ReadOnly Property CurrentPage As Integer

    Property CurrentPageIndex As Integer

    ReadOnly Property TotalPageCount As Integer

    ReadOnly Property IsFirstPage As Boolean

    ReadOnly Property IsLastPage As Boolean

    ReadOnly Property ShowPageControl As Boolean

    ReadOnly Property Items As ICollection(Of T)

    ReadOnly Property ShowFirstPageCommand As RelayCommand

    ReadOnly Property ShowPreviousPageCommand As RelayCommand

    ReadOnly Property ShowNextPageCommand As RelayCommand

    ReadOnly Property ShowLastPageCommand As RelayCommand

    Sub UpdateSourceList(source As ICollection(Of T))

  End Interface
End Namespace
