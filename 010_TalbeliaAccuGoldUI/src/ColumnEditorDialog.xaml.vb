' Lets the user choose and order columns by dragging items between the available and active list
' boxes. A left-button press records a start point, and moving past the system drag threshold
' starts a drag that carries the item's data context. Hovering an item shows a before or after
' border from its template. A drop then adds or moves the column and renumbers every DisplayIndex
' in list order. OK sends CloseColumnEditorMessage before closing, while Cancel only closes.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Imports Obdedex.BuildingBlocks.Tracking

Imports Talbelia.AccuGold.UI.Controls

Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session

Imports GalaSoft.MvvmLight.Messaging

<CLSCompliant(False)>
Partial Public Class ColumnEditorDialog
    Inherits TrackingMetroWindow

#Region "Members"

    ''' <summary>
    ''' Window-relative point of the last left-button press on an item. The drag threshold is
    ''' measured from here.
    ''' </summary>
    Private _dragStartPoint As Point

#End Region

#Region "Construction"

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region "Selection changed"

    ''' <summary>
    ''' Keeps the selected column in view, for example after Move or Add selects an item that landed
    ''' off screen.
    ''' </summary>
    Private Sub ActiveColumnsList_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs) Handles ActiveColumnsList.SelectionChanged
        ActiveColumnsList.ScrollIntoView(ActiveColumnsList.SelectedItem)
    End Sub

    Private Sub AvailableColumnsList_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs) Handles AvailableColumnsList.SelectionChanged
        AvailableColumnsList.ScrollIntoView(AvailableColumnsList.SelectedItem)
    End Sub

#End Region

#Region "Button Events"

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Messenger.Default.Send(New CloseColumnEditorMessage())

        ' Close the dialog
        Me.Close()
    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Me.Close()
    End Sub

#End Region

#Region "DragDrop"

    ''' <summary>
    ''' Starts at the child's parent, not the child itself, and walks up to the nearest ancestor of
    ''' type T. Returns Nothing once the root is passed.
    ''' </summary>
    Private Function FindVisualParent(Of T As DependencyObject)(ByVal child As DependencyObject) As T
        Dim parent = VisualTreeHelper.GetParent(child)
        Dim result As T

        If parent Is Nothing Then
            result = Nothing 'This can return nothing as well
        Else
            Dim p = TryCast(parent, T)
            If p IsNot Nothing Then
                result = p
            Else
                result = Me.FindVisualParent(Of T)(parent)
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' A drag starts only while the left button is held and the pointer has left the threshold box
    ''' around _dragStartPoint. The data is the item's DataContext, so the drop handlers read it
    ''' back by type.
    ''' </summary>
    Private Sub ListBox_PreviewMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles AvailableColumnsList.PreviewMouseMove, ActiveColumnsList.PreviewMouseMove
        If Not IsLeftButtonPressed(e) Then Return
        If Not IsMouseMovementBigEnough(e) Then Return

        Dim listBoxItem = Me.FindVisualParent(Of ListBoxItem)(CType(e.OriginalSource, DependencyObject))

        If listBoxItem IsNot Nothing Then
            Dim view = listBoxItem.DataContext
            DragDrop.DoDragDrop(listBoxItem, view, DragDropEffects.Move)
        End If
    End Sub

    Private Shared Function IsLeftButtonPressed(ByVal e As MouseEventArgs) As Boolean
        Return e.LeftButton = System.Windows.Input.MouseButtonState.Pressed
    End Function

    Private Function IsMouseMovementBigEnough(ByVal e As MouseEventArgs) As Boolean
        Dim currentPosition = e.GetPosition(Nothing)

        ' Either axis alone is enough: with minimums of 4 and a move of 3 across and 5 down, the
        ' vertical 5 exceeds 4, so the drag starts.
        Dim difference = _dragStartPoint - currentPosition
        Return Math.Abs(difference.X) > SystemParameters.MinimumHorizontalDragDistance OrElse Math.Abs(difference.Y) > SystemParameters.MinimumVerticalDragDistance
    End Function

    Private Sub ListBoxItem_PreviewMouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        _dragStartPoint = e.GetPosition(Nothing)
    End Sub

    Private Sub ListBoxItem_MouseEnter(sender As Object, E As MouseEventArgs)
        Dim targetItem = TryCast(sender, ListBoxItem)

        If targetItem IsNot Nothing Then
            targetItem.Cursor = CType(Resources("CursorOpenHand"), TextBlock).Cursor
            targetItem.ToolTip = "Drag and drop to change columns"
        End If
    End Sub

    Private Sub ListBoxItem_MouseLeave(sender As Object, E As MouseEventArgs)
        Dim targetItem = TryCast(sender, ListBoxItem)

        If targetItem IsNot Nothing Then
            targetItem.Cursor = Nothing
            targetItem.ToolTip = Nothing
        End If
    End Sub

#Region "DragDrop insertion marker"

    ''' <summary>
    ''' Marks where the column would land, where an index of -1 means outside the active list. A
    ''' source from the available list, or from below the target, gets the before marker, matching
    ''' Add and an upward Move. A source from above gets the after marker, matching a downward Move.
    ''' </summary>
    Private Sub ListBoxItem_DragOver(ByVal sender As Object, ByVal e As DragEventArgs)
        Dim targetItem = TryCast(sender, ListBoxItem)
        If targetItem Is Nothing Then Return

        Dim sourceItem = GetColumnItemFromDragEvent(e)
        If sourceItem Is Nothing Then Return

        Dim targetColumn = CType(targetItem.DataContext, ColumnItem)

        Dim sourceIndex = ActiveColumnsList.Items.IndexOf(sourceItem)
        Dim targetIndex = ActiveColumnsList.Items.IndexOf(targetColumn)
        ' No marker appears over the dragged item itself, or when both items are outside the
        ' active list.
        If sourceIndex = targetIndex Then Return

        Dim beforeBorder As Border = GetBeforeBorder(targetItem)
        Dim afterBorder As Border = GetAfterBorder(targetItem)

        If sourceIndex > targetIndex OrElse sourceIndex < 0 Then
            beforeBorder.Visibility = Visibility.Visible
        Else
            afterBorder.Visibility = Visibility.Visible
        End If
    End Sub

    Private Sub ListBoxItem_DragLeave(sender As Object, e As DragEventArgs)
        Dim targetItem = TryCast(sender, ListBoxItem)
        If targetItem Is Nothing Then Return

        GetBeforeBorder(targetItem).Visibility = Visibility.Hidden
        GetAfterBorder(targetItem).Visibility = Visibility.Hidden
    End Sub

    ''' <summary>
    ''' A source not yet in the active list is added before the target, and one already in it is
    ''' moved.
    ''' </summary>
    Private Sub ListBoxItem_Drop(ByVal sender As Object, ByVal e As DragEventArgs)
        Dim targetItem = TryCast(sender, ListBoxItem)
        If targetItem Is Nothing Then Return

        Dim targetColumn = TryCast(targetItem.DataContext, ColumnItem)
        If targetColumn Is Nothing Then Return

        Dim sourceItem = GetColumnItemFromDragEvent(e)
        If sourceItem Is Nothing Then Return

        Dim sourceIndex = ActiveColumnsList.Items.IndexOf(sourceItem)
        Dim targetIndex = ActiveColumnsList.Items.IndexOf(targetColumn)

        ' A target outside the active list has no insert position, so the drop is ignored.
        If targetIndex < 0 Then
            ClearInsertionMarker(targetItem)
            Return
        End If

        If sourceIndex < 0 Then
            Add(sourceItem, targetIndex)
        Else
            Move(sourceItem, sourceIndex, targetIndex)
        End If

        ' Markers are cleared on every realized active item, since the reorder shifts which
        ' containers sit where.
        ClearInsertionMarker()
    End Sub

    ''' <summary>
    ''' The FavoredColumnItem format is checked before plain ColumnItem. Any exception from the data
    ''' object is swallowed and gives Nothing, which callers treat as nothing to drop.
    ''' </summary>
    Private Shared Function GetColumnItemFromDragEvent(e As DragEventArgs) As ColumnItem
        Dim result As ColumnItem = Nothing

        Try
            If e.Data.GetDataPresent(GetType(FavoredColumnItem)) Then
                result = CType(e.Data.GetData(GetType(FavoredColumnItem)), ColumnItem)
            ElseIf e.Data.GetDataPresent(GetType(ColumnItem)) Then
                result = CType(e.Data.GetData(GetType(ColumnItem)), ColumnItem)
            End If
        Catch ex As Exception
        End Try

        Return result
    End Function

    Private Sub ClearInsertionMarker()
        For Each item As Object In Me.ActiveColumnsList.Items
            If item IsNot Nothing Then
                ' ContainerFromItem gives Nothing for items without a generated container, such as
                ' virtualized ones, so those items are skipped.
                Dim listBoxItem = CType(ActiveColumnsList.ItemContainerGenerator?.ContainerFromItem(item), ListBoxItem)

                If listBoxItem IsNot Nothing Then
                    ClearInsertionMarker(listBoxItem)
                End If
            End If
        Next
    End Sub

    Private Shared Sub ClearInsertionMarker(targetItem As ListBoxItem)
        HideBorder(GetBeforeBorder(targetItem))
        HideBorder(GetAfterBorder(targetItem))
    End Sub

    Private Shared Sub HideBorder(border As Border)
        If border IsNot Nothing Then border.Visibility = Visibility.Hidden
    End Sub

#End Region

    ''' <summary>
    ''' FindName returns Nothing when the item's template has no element of that name, and
    ''' HideBorder tolerates that.
    ''' </summary>
    Private Shared Function GetAfterBorder(targetItem As ListBoxItem) As Border
        Return DirectCast(targetItem.Template.FindName("InsertAfterBorder", targetItem), Border)
    End Function

    Private Shared Function GetBeforeBorder(targetItem As ListBoxItem) As Border
        Return DirectCast(targetItem.Template.FindName("InsertBeforeBorder", targetItem), Border)
    End Function

    ''' <summary>
    ''' Moving down inserts after the target and then removes the original. For [A,B,C,D], moving A
    ''' from 0 to 2 inserts at 3 to give [A,B,C,A,D], then removing index 0 gives [B,C,A,D]. Moving
    ''' up inserts before the target and then removes the original, whose index has shifted by one.
    ''' Moving D from 3 to 1 gives [A,D,B,C,D], then removing index 4 gives [A,D,B,C].
    ''' </summary>
    Private Sub Move(source As ColumnItem, sourceIndex As Integer, targetIndex As Integer)
        If sourceIndex = targetIndex Then Return

        Dim columnsCollection = DirectCast(ActiveColumnsList.ItemsSource, ObservableCollection(Of ColumnItem))

        If sourceIndex < targetIndex Then
            columnsCollection.Insert(targetIndex + 1, source)
            columnsCollection.RemoveAt(sourceIndex)
        Else
            Dim sourceToDelete = sourceIndex + 1
            ' Count + 1 is the size after the insert, so the shifted index must still fall inside
            ' the list.
            If columnsCollection.Count + 1 > sourceToDelete Then
                columnsCollection.Insert(targetIndex, source)
                columnsCollection.RemoveAt(sourceToDelete)
            End If
        End If

        ' Renumbers DisplayIndex from 0 upward so that it matches the new list positions.
        Dim i As Integer = 0
        For Each column As ColumnItem In columnsCollection
            column.DisplayIndex = i
            i += 1
        Next

        ActiveColumnsList.SelectedItem = source
    End Sub

    ''' <summary>
    ''' A FavoredColumnItem is unwrapped so the active list holds its underlying Column. That column
    ''' is inserted before the target, marked IsActive and renumbered the same way Move does.
    ''' </summary>
    Private Sub Add(source As ColumnItem, targetIndex As Integer)
        Dim favored = TryCast(source, FavoredColumnItem)
        If favored IsNot Nothing Then
            source = favored.Column
        End If

        Dim columnsCollection = DirectCast(ActiveColumnsList.ItemsSource, ObservableCollection(Of ColumnItem))
        columnsCollection.Insert(targetIndex, source)
        source.IsActive = True

        Dim i As Integer = 0
        For Each column As ColumnItem In columnsCollection
            column.DisplayIndex = i
            i += 1
        Next

        ActiveColumnsList.SelectedItem = source
    End Sub

#End Region

End Class
