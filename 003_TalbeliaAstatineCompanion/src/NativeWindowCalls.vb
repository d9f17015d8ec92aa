Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Interop

''' <summary>
''' INativeWindowCalls over the Win32 window and monitor calls. Positions are screen pixels.
''' </summary>
Public Class NativeWindowCalls
    Implements INativeWindowCalls

    ''' <summary>
    ''' With this flag MonitorFromWindow returns the nearest monitor for a window that lies on none,
    ''' so GetMonitorInfo still gets a monitor handle.
    ''' </summary>
    Private Const MONITOR_DEFAULTTONEAREST As UInteger = 2
    ''' <summary>
    ''' Keeps the window's place in the z-order and does not activate it, so SetWindowPos changes
    ''' only the bounds.
    ''' </summary>
    Private Const SWP_NOZORDER As UInteger = &H4
    Private Const SWP_NOACTIVATE As UInteger = &H10
    ''' <summary>
    ''' GetDeviceCaps index for the screen's logical pixels per inch along the width.
    ''' </summary>
    Private Const LOGPIXELSX As Integer = 88
    Private Const DefaultDpi As Double = 96.0

    ''' <summary>
    ''' Same layout as the Win32 RECT, given as edges rather than sizes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    ''' <summary>
    ''' Same layout as Win32 MONITORINFO. cbSize must hold the structure's size before
    ''' GetMonitorInfo is called.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure MONITORINFO
        Public cbSize As Integer
        Public rcMonitor As RECT
        Public rcWork As RECT
        Public dwFlags As UInteger
    End Structure

    <DllImport("user32.dll", SetLastError:=True)>
    Private Shared Function GetWindowRect(hWnd As IntPtr, ByRef lpRect As RECT) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("user32.dll", SetLastError:=True)>
    Private Shared Function SetWindowPos(hWnd As IntPtr, hWndInsertAfter As IntPtr, x As Integer, y As Integer, cx As Integer, cy As Integer, uFlags As UInteger) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("user32.dll")>
    Private Shared Function MonitorFromWindow(hWnd As IntPtr, dwFlags As UInteger) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Private Shared Function GetMonitorInfo(hMonitor As IntPtr, ByRef lpmi As MONITORINFO) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("user32.dll")>
    Private Shared Function GetDC(hWnd As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Private Shared Function ReleaseDC(hWnd As IntPtr, hDC As IntPtr) As Integer
    End Function

    <DllImport("gdi32.dll")>
    Private Shared Function GetDeviceCaps(hdc As IntPtr, nIndex As Integer) As Integer
    End Function

    ''' <summary>
    ''' The working area (screen less task bar) of the monitor the window is on.
    ''' </summary>
    Public Function GetCurrentWorkingAreaOfWindow(hWnd As IntPtr) As Rectangle Implements INativeWindowCalls.GetCurrentWorkingAreaOfWindow
        ' cbSize comes from the marshalled size, which GetMonitorInfo needs to accept the
        ' structure.
        Dim info As New MONITORINFO With {.cbSize = Marshal.SizeOf(GetType(MONITORINFO))}
        ' The return value is not checked. If the call fails, info keeps its zero rectangles and
        ' the result is empty at 0,0.
        GetMonitorInfo(MonitorFromWindow(hWnd, MONITOR_DEFAULTTONEAREST), info)
        ' rcWork leaves out the task bar. FromLTRB turns edges into sizes, so 0,0,1920,1040 gives
        ' a 1920 by 1040 rectangle.
        Return Rectangle.FromLTRB(info.rcWork.Left, info.rcWork.Top, info.rcWork.Right, info.rcWork.Bottom)
    End Function

    Public Function GetCurrentWorkingAreaOfWindow(window As Window) As Rectangle Implements INativeWindowCalls.GetCurrentWorkingAreaOfWindow
        ' WindowInteropHelper supplies the native handle behind the WPF window.
        Return GetCurrentWorkingAreaOfWindow(New WindowInteropHelper(window).Handle)
    End Function

    Public Function GetWindowPosition(hWnd As IntPtr) As WindowPosition Implements INativeWindowCalls.GetWindowPosition
        Dim bounds As RECT
        ' GetWindowRect fills bounds through ByRef. Its result is ignored, so a failure leaves all
        ' edges at zero.
        GetWindowRect(hWnd, bounds)
        ' Edges become sizes: left 100 and right 900 give a width of 800.
        Return New WindowPosition(bounds.Left, bounds.Top, bounds.Right - bounds.Left, bounds.Bottom - bounds.Top)
    End Function

    Public Function GetWindowPosition(window As Window) As WindowPosition Implements INativeWindowCalls.GetWindowPosition
        Return GetWindowPosition(New WindowInteropHelper(window).Handle)
    End Function

    Public Sub SetWindowPosition(hWnd As IntPtr, position As WindowPosition) Implements INativeWindowCalls.SetWindowPosition
        ' The zero insert-after handle is ignored because of SWP_NOZORDER. The values are screen
        ' pixels, not WPF units.
        SetWindowPos(hWnd, IntPtr.Zero, position.Left, position.Top, position.Width, position.Height, SWP_NOZORDER Or SWP_NOACTIVATE)
    End Sub

    Public Sub SetWindowPosition(window As Window, position As WindowPosition) Implements INativeWindowCalls.SetWindowPosition
        SetWindowPosition(New WindowInteropHelper(window).Handle, position)
    End Sub

    ''' <summary>
    ''' Screen pixels per WPF unit: 1.0 at 96 dpi, 1.5 at 144 dpi.
    ''' </summary>
    Public Function GetDisplayScalingFactor() As Double Implements INativeWindowCalls.GetDisplayScalingFactor
        ' Device context of the whole screen, from a null window handle. Finally releases it even
        ' if GetDeviceCaps throws.
        Dim screenDc = GetDC(IntPtr.Zero)
        Try
            ' The screen's dpi divided by 96, so 120 dpi gives 1.25. One value serves every
            ' monitor.
            Return GetDeviceCaps(screenDc, LOGPIXELSX) / DefaultDpi
        Finally
            ReleaseDC(IntPtr.Zero, screenDc)
        End Try
    End Function
End Class
