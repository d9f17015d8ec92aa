' Lets the user pick a row and column count, each from 1 to 4, on a 4x4 grid of buttons, as in a
' table-size picker. Hovering over a cell records it as the proposed size. Clicking a cell sets
' RowCount and ColumnCount to that cell's zero-based indices plus one. Every change reapplies the
' highlight and set visual states to all 16 cells. The constructor must fill the cell array before
' it attaches handlers, because the handler loop reads each array slot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Effects
Imports Obdedex.LogWrapper

Partial Public Class RowColumnCountPicker
    Inherits UserControl

    ''' <summary>
    ''' Zero-based grid position of a cell.
    ''' </summary>
    Private Class RowColumnTuple
        Public Property RowIndex As Integer

        Public Property ColumnIndex As Integer
    End Class

    ''' <summary>
    ''' With 3 as the upper bound, each dimension has 4 cells. The column bound is tied to the row
    ''' bound, so the grid is always square.
    ''' </summary>
    Private Const MaxRowIndex As Integer = 3
    Private Const MaxColumnIndex As Integer = MaxRowIndex

    ''' <summary>
    ''' In VB, array bounds are inclusive upper bounds, so this array holds 4x4 cells.
    ''' </summary>
    Private ReadOnly _cells(MaxRowIndex, MaxColumnIndex) As Button

    ''' <summary>
    ''' Holds the cell from the last mouse-enter. The flag stays False until the first hover, so
    ''' nothing is highlighted before then.
    ''' </summary>
    Private _proposedRowColumnCount As New RowColumnTuple
    Private _hasProposedRowColumnCount As Boolean = False


    Public Shared ReadOnly RowCountProperty As DependencyProperty =
        DependencyProperty.Register("RowCount", GetType(Integer), GetType(RowColumnCountPicker))

    Public Shared ReadOnly ColumnCountProperty As DependencyProperty =
        DependencyProperty.Register("ColumnCount", GetType(Integer), GetType(RowColumnCountPicker))


    ''' <summary>
    ''' Writing through this property also refreshes all cell states. The Loaded handler applies the
    ''' states for the starting values.
    ''' </summary>
    Public Property RowCount As Integer
        Get
            Return GetValue(RowCountProperty)
        End Get
        Set(ByVal value As Integer)
            SetValue(RowCountProperty, value)
            UpdateCellStates()
        End Set
    End Property

    Public Property ColumnCount As Integer
        Get
            Return GetValue(ColumnCountProperty)
        End Get
        Set(ByVal value As Integer)
            SetValue(ColumnCountProperty, value)
            UpdateCellStates()
        End Set
    End Property


    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        InitalizeCellArray()
        InitializeCellEventHandlers()
    End Sub

    Private Sub InitalizeCellArray()
        _cells(0, 0) = Cell11
        _cells(0, 1) = Cell12
        _cells(0, 2) = Cell13
        _cells(0, 3) = Cell14

        _cells(1, 0) = Cell21
        _cells(1, 1) = Cell22
        _cells(1, 2) = Cell23
        _cells(1, 3) = Cell24

        _cells(2, 0) = Cell31
        _cells(2, 1) = Cell32
        _cells(2, 2) = Cell33
        _cells(2, 3) = Cell34

        _cells(3, 0) = Cell41
        _cells(3, 1) = Cell42
        _cells(3, 2) = Cell43
        _cells(3, 3) = Cell44
    End Sub

    Private Sub InitializeCellEventHandlers()
        For row As Integer = 0 To MaxRowIndex
            For column As Integer = 0 To MaxColumnIndex
                ' Each of the 16 buttons shares the same two handlers. Each handler finds the
                ' sender's position through GetCellRowColumnIndex.
                _cells(row, column).AddHandler(ButtonBase.ClickEvent, New RoutedEventHandler(AddressOf OnCellClick))
                _cells(row, column).AddHandler(MouseEnterEvent, New RoutedEventHandler(AddressOf OnCellMouseEnter))
            Next
        Next
    End Sub


    Private Sub OnCellClick(sender As Object, e As RoutedEventArgs)
        Dim btn As Button = TryCast(sender, Button)
        If Nothing IsNot btn Then
            Dim rowColIndex = GetCellRowColumnIndex(btn)

            ' A click on the cell at (1,2) gives RowCount 2 and ColumnCount 3.
            RowCount = rowColIndex.RowIndex + 1
            ColumnCount = rowColIndex.ColumnIndex + 1

            UpdateCellStates()
        End If
    End Sub

    ''' <summary>
    ''' Searches the grid for this exact button instance. It throws if the button is not one of the
    ''' 16 cells.
    ''' </summary>
    Private Function GetCellRowColumnIndex(cell As Button) As RowColumnTuple
        For row As Integer = 0 To MaxRowIndex
            For column As Integer = 0 To MaxColumnIndex
                If cell Is _cells(row, column) Then
                    Return New RowColumnTuple With {.RowIndex = row, .ColumnIndex = column}
                End If
            Next
        Next

        Throw New IndexOutOfRangeException("Element not found in collection!")
    End Function

    Private Sub UpdateCellStates()
        For row As Integer = 0 To MaxRowIndex
            For column As Integer = 0 To MaxColumnIndex
                UpdateCellState(row, column)
            Next
        Next
    End Sub


    Private Sub UpdateCellState(row As Integer, col As Integer)
        UpdateHighlightState(row, col)
        UpdateSetState(row, col)
    End Sub

    Private Sub UpdateHighlightState(row As Integer, col As Integer)
        If IsProposedCell(row, col) Then
            VisualStateManager.GoToState(_cells(row, col), "IsHighlighted", False)
        Else
            VisualStateManager.GoToState(_cells(row, col), "IsNotHighlighted", False)
        End If
    End Sub

    Private Function IsProposedCell(row As Integer, col As Integer) As Boolean
        ' Not (col > index) is the same as col <= index, so the highlight covers the rectangle
        ' from the top-left cell to the proposed cell. A proposed cell of (1,2) highlights rows
        ' 0–1 and columns 0–2.
        Return If(_hasProposedRowColumnCount, (row <= _proposedRowColumnCount.RowIndex) AndAlso
                                              Not (col > _proposedRowColumnCount.ColumnIndex), False)
    End Function

    Private Sub UpdateSetState(row As Integer, col As Integer)
        ' Runs after UpdateHighlightState. A cell inside both the set rectangle and the proposed
        ' rectangle gets the combined state.
        If IsSetCell(row, col) AndAlso IsProposedCell(row, col) Then
            VisualStateManager.GoToState(_cells(row, col), "IsSetAndHighlited", False)
        ElseIf IsSetCell(row, col) Then
            VisualStateManager.GoToState(_cells(row, col), "IsSet", False)
        Else
            VisualStateManager.GoToState(_cells(row, col), "IsNotSet", False)
        End If
    End Sub

    Private Function IsSetCell(row As Integer, col As Integer) As Boolean
        ' A count of 0 gives a maximum index of -1, so no cell counts as set.
        Dim maxRow = RowCount - 1
        Dim maxCol = ColumnCount - 1

        Return (row <= maxRow) AndAlso Not (col > maxCol)
    End Function


    Private Sub OnCellMouseEnter(sender As Object, e As RoutedEventArgs)
        Dim btn As Button = TryCast(sender, Button)
        If Nothing IsNot btn Then
            Dim rowColIndex = GetCellRowColumnIndex(btn)
            ' Entering any cell moves the proposal there and repaints the whole grid.
            _hasProposedRowColumnCount = True
            _proposedRowColumnCount = rowColIndex
            UpdateCellStates()
        End If
    End Sub

    Private Sub RowColumnCountPickerLoaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        UpdateCellStates()
    End Sub

End Class
