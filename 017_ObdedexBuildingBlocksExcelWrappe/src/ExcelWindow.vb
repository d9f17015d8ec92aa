' Presents an Excel application window in System.Windows terms: it maps Excel's window state to
' and from WindowState, exposes the window handle, and turns resizes into WindowSizeChanged events
' that carry the size change in pixels. OnWindowResize takes a workbook and window like Excel's
' window-resize event and compares the new window rectangle with _oldPosition, which
' RememberWindowPosition refreshes from the application's bounds after each normal-state resize.
' IsWorkBookOpen scans the application's open workbooks by name prefix.
Imports System.Windows
Imports System.ComponentModel
Imports [ME] = Microsoft.Office.Interop.Excel

<System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage()>
<CLSCompliant(False)>
Partial Public Class ExcelWindow
    Implements IAmAExcelWindow

    ''' <summary>
    ''' Typed interop application behind every property here; RememberWindowPosition also locks on
    ''' this object.
    ''' </summary>
    Private _excelInstance As [ME].Application
    ''' <summary>
    ''' Last known bounds in points; resize deltas are measured against this rectangle.
    ''' </summary>
    Private _oldPosition As Rect
    Private ReadOnly _managedExcelInstance As IAmAExcelInstance
    ''' <summary>
    ''' Returned as IsNewInstance.
    ''' </summary>
    Private _createdWithTemplate As Boolean

    Public Event WindowSizeChanged As IAmAExcelWindow.WindowSizeChangedEventHandler Implements IAmAExcelWindow.WindowSizeChanged

    Public ReadOnly Property WindowHandle As IntPtr Implements IAmAExcelWindow.WindowHandle
        Get
            ' Excel reports Hwnd as an integer; converting it to IntPtr gives the form native
            ' window calls expect.
            Return CType(_excelInstance.Hwnd, IntPtr)
        End Get
    End Property

    Public Property WindowState As WindowState Implements IAmAExcelWindow.WindowState
        Get
            ' Every Excel state other than maximized or minimized, xlNormal included, reads as
            ' Normal.
            Select Case _excelInstance.WindowState
                Case [ME].XlWindowState.xlMaximized
                    Return System.Windows.WindowState.Maximized
                Case [ME].XlWindowState.xlMinimized
                    Return System.Windows.WindowState.Minimized
                Case Else
                    Return System.Windows.WindowState.Normal
            End Select
        End Get
        Set(value As WindowState)
            Select Case value
                Case System.Windows.WindowState.Maximized
                    _excelInstance.WindowState = [ME].XlWindowState.xlMaximized
                Case System.Windows.WindowState.Minimized
                    _excelInstance.WindowState = [ME].XlWindowState.xlMinimized
                ' Normal and any other value put Excel into xlNormal.
                Case Else
                    _excelInstance.WindowState = [ME].XlWindowState.xlNormal
            End Select
        End Set
    End Property

    Public ReadOnly Property ExcelInstance As IAmAExcelInstance Implements IAmAExcelWindow.ExcelInstance
        Get
            Return _managedExcelInstance
        End Get
    End Property

    Public ReadOnly Property IsNewInstance As Boolean Implements IAmAExcelWindow.IsNewInstance
        Get
            Return _createdWithTemplate
        End Get
    End Property

    Private Sub RememberWindowPosition()
        If _excelInstance IsNot Nothing Then
            ' The lock keeps the four reads and the store together, so two concurrent calls cannot
            ' interleave a half-updated rectangle.
            SyncLock _excelInstance
                ' Excel reports Width, Height, Left and Top in points, the same unit
                ' OnWindowResize compares in.
                Dim size As New Size(_excelInstance.Width, _excelInstance.Height)
                Dim location As New Point(_excelInstance.Left, _excelInstance.Top)
                _oldPosition = New Rect(location, size)
            End SyncLock
        End If
    End Sub

    Private Sub OnWindowResize(workbook As [ME].Workbook, window As [ME].Window)
        ' Minimized and maximized resizes are ignored and leave _oldPosition alone, so the next
        ' normal resize is compared with the last normal bounds.
        If window.WindowState <> [ME].XlWindowState.xlMinimized AndAlso window.WindowState <> [ME].XlWindowState.xlMaximized Then
            Dim size As New Size(window.Width, window.Height)
            Dim location = New Point(window.Left, window.Top)
            Dim newPosition = New Rect(location, size)
            ' Fires only when left and top each moved less than 3 points, which in
            ' effect means a drag of the right or bottom edge. Moves still refresh the stored position
            ' below.
            If IsEqualWithEpsilon(newPosition.Left, _oldPosition.Left, 3.0) AndAlso IsEqualWithEpsilon(newPosition.Top, _oldPosition.Top, 3.0) Then 'Only fire changes width or height sizing event when the top or left location is not changed
                ' Example: an old width of 400 and a new width of 430 points give widthDelta 30,
                ' which the scaling below turns into about 40 pixels; shrinking gives a negative
                ' delta.
                Dim widthDelta As Double = (newPosition.Width - _oldPosition.Width)
                Dim heightDelta As Double = (newPosition.Height - _oldPosition.Height)
                'Factor 1.333333 will convert points to pixels.
                'In Windows (DPI function gives you points to pixel (dots) conversion at 96 dots per inch (dpi).
                Const pointsToPixels As Double = 1.333333
                widthDelta *= pointsToPixels
                heightDelta *= pointsToPixels
                RaiseEvent WindowSizeChanged(Me, New ExcelWindowSizeChangedEventArgs(widthDelta, heightDelta))
            End If
            ' Refreshing after every normal resize, moves included, means the next comparison
            ' starts from the current bounds.
            RememberWindowPosition()
        End If
    End Sub

    ''' <summary>
    ''' The comparison is strict: values exactly 3.0 apart with epsilon 3.0 count as unequal.
    ''' </summary>
    Private Shared Function IsEqualWithEpsilon(input1 As Double, input2 As Double, epsilon As Double) As Boolean
        Return Math.Abs(input1 - input2) < epsilon
    End Function

    Public Function IsWorkBookOpen(ByVal name As String) As Boolean Implements IAmAExcelWindow.IsWorkBookOpen
        For Each wb As [ME].Workbook In _excelInstance.Workbooks
            ' Prefix match, so "Book" matches "Book1.xlsx"; StartsWith is case- and
            ' culture-sensitive, and an empty name matches whenever any workbook is open.
            If wb.Name.StartsWith(name) Then Return True
        Next
        Return False
    End Function
End Class
