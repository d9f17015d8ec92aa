Imports System.Windows

''' <summary>
''' Puts the companion window (the app) at the right edge of its screen with the main window
''' (Excel) filling the rest, and keeps the two together while either is resized.
''' </summary>
Public Class WindowCompanion
    ''' <summary>
    ''' The companion takes a quarter of the working area's width.
    ''' </summary>
    Private Const CompanionShareOfWidth As Integer = 4

    Private ReadOnly _nativeApi As INativeWindowCalls
    Private ReadOnly _resizeMonitor As WindowResizeMonitor

    Public Sub New()
        Me.New(New NativeWindowCalls())
    End Sub

    Public Sub New(nativeApi As INativeWindowCalls)
        _nativeApi = nativeApi
        _resizeMonitor = New WindowResizeMonitor(nativeApi)
    End Sub

    Public Sub EnterCompanionMode(companionWindow As Window, mainWindow As IAmAWindow)
        ' Both windows must be in the normal state to be placed.
        companionWindow.WindowState = WindowState.Normal
        mainWindow.WindowState = WindowState.Normal

        Dim workingArea = _nativeApi.GetCurrentWorkingAreaOfWindow(companionWindow)
        Dim companionWidth = workingArea.Width \ CompanionShareOfWidth
        _nativeApi.SetWindowPosition(mainWindow.WindowHandle, New WindowPosition(workingArea.Left, workingArea.Top, workingArea.Width - companionWidth, workingArea.Height))
        _nativeApi.SetWindowPosition(companionWindow, New WindowPosition(workingArea.Right - companionWidth, workingArea.Top, companionWidth, workingArea.Height))

        _resizeMonitor.StartMonitoringForResize(companionWindow, mainWindow)
    End Sub

    ''' <summary>
    ''' The main window is maximized again; the companion window restores its own bounds.
    ''' </summary>
    Public Sub ExitCompanionMode(companionWindow As Window, mainWindow As IAmAWindow)
        _resizeMonitor.StopMonitoringForResize()
        mainWindow.WindowState = WindowState.Maximized
    End Sub
End Class
