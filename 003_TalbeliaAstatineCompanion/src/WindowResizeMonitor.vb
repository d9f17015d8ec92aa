' When the companion window is resized from its left edge, the main window's width changes by the
' opposite amount. When the main window's width changes, the companion's left edge moves by the
' same amount while its right edge stays put. Each size handler adds its window's width change to
' a locked accumulator and restarts a timer, so a burst of changes is applied once, a delay after
' the last one. While one window's change is applied, the other window's handler is detached so
' the induced resize does not bounce back, then reattached later on a pool thread.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Timers
Imports System.Windows

Public Class WindowResizeMonitor
    Implements IDisposable

    Private ReadOnly _nativeApi As INativeWindowCalls
    ''' <summary>
    ''' Milliseconds, used both as the timer interval and as the pause before a detached handler is
    ''' reattached.
    ''' </summary>
    Private ReadOnly _delay As Integer
    ''' <summary>
    ''' May be Nothing, in which case GetDispatcher builds one from the companion window's
    ''' Dispatcher.
    ''' </summary>
    Private ReadOnly _dispatcher As IDispatcherWrapper

    Private _companionWindow As Window
    ''' <summary>
    ''' Companion geometry as last seen, refreshed after every companion SizeChanged, so a left-edge
    ''' drag shows up as an unchanged right, top and bottom.
    ''' </summary>
    Private _oldCompanionWindowPosition As Rect
    ''' <summary>
    ''' Written by the size handler and read-and-reset by the timer thread, both under
    ''' _companionDeltaLock, so no change is lost between read and reset.
    ''' </summary>
    Private _companionWidthDelta As Double
    Private ReadOnly _companionDeltaLock As New Object
    Private _companionResizeDelayTimer As System.Timers.Timer
    Private _mainWindow As IAmAWindow
    Private _mainWidthDelta As Double
    Private ReadOnly _mainDeltaLock As New Object
    Private _mainResizeDelayTimer As New System.Timers.Timer
    Private _isMonitoringActive As Boolean
    Private _isDisposedValue As Boolean

    Public Sub New(nativeApi As INativeWindowCalls)
        Me.New(nativeApi, 150)
    End Sub

    Public Sub New(nativeApi As INativeWindowCalls, delay As Integer, dispatcher As IDispatcherWrapper)
        Me.New(nativeApi, delay)
        _dispatcher = dispatcher
    End Sub

    Public Sub New(nativeApi As INativeWindowCalls, delay As Integer)
        _nativeApi = nativeApi
        _delay = delay
        ' AutoReset is True, but each Elapsed handler stops its timer first, so a timer fires once
        ' per Start; calling Stop then Start restarts the countdown.
        _companionResizeDelayTimer = New System.Timers.Timer(_delay) With {.Enabled = False, .AutoReset = True}
        _mainResizeDelayTimer = New System.Timers.Timer(_delay) With {.Enabled = False, .AutoReset = True}
        _isMonitoringActive = False
    End Sub

    Public Sub StartMonitoringForResize(companionWindow As Window, mainWindow As IAmAWindow)
        ' Detaches any previous windows and timer handlers first, so calling this twice never
        ' doubles the subscriptions.
        StopMonitoringForResize()
        _companionWindow = companionWindow
        _mainWindow = mainWindow
        RememberCompanionWindowPosition()
        AddHandler _companionResizeDelayTimer.Elapsed, AddressOf OnCompanionResizeDelayElapsed
        AddHandler _mainResizeDelayTimer.Elapsed, AddressOf OnMainResizeDelayElapsed
        AddHandler _companionWindow.SizeChanged, AddressOf OnCompanionWindowSizeChanged
        AddHandler _mainWindow.WindowSizeChanged, AddressOf OnMainWindowSizeChanged
        _isMonitoringActive = True
    End Sub

    Private Sub RememberCompanionWindowPosition()
        Dim size As New System.Windows.Size(_companionWindow.Width, _companionWindow.Height)
        Dim point As New System.Windows.Point(_companionWindow.Left, _companionWindow.Top)
        _oldCompanionWindowPosition = New Rect(point, size)
    End Sub

    Public Sub StopMonitoringForResize()
        ' Cleared first so that a reattach already queued by DelayAction sees False and does
        ' nothing.
        _isMonitoringActive = False
        If _companionWindow IsNot Nothing Then
            RemoveHandler _companionWindow.SizeChanged, AddressOf OnCompanionWindowSizeChanged
        End If

        If _mainWindow IsNot Nothing Then
            RemoveHandler _mainWindow.WindowSizeChanged, AddressOf OnMainWindowSizeChanged
        End If

        RemoveHandler _companionResizeDelayTimer.Elapsed, AddressOf OnCompanionResizeDelayElapsed
        RemoveHandler _mainResizeDelayTimer.Elapsed, AddressOf OnMainResizeDelayElapsed
        _companionResizeDelayTimer.Stop()
        _mainResizeDelayTimer.Stop()
        _companionWidthDelta = 0
        _mainWidthDelta = 0
        _companionWindow = Nothing
        _mainWindow = Nothing
    End Sub

    Private Sub OnCompanionResizeDelayElapsed(sender As Object, e As ElapsedEventArgs)
        _companionResizeDelayTimer.Stop()
        ' When windows aren't measured in logical pixels due to display scaling options
        ' on the computer then we need to include in the equation
        Dim scale As Double = GetDisplayScalingFactor()
        Dim companionWidthDelta As Double
        SyncLock _companionDeltaLock
            ' Example: the companion grew by 20 at scale 1.5, which gives 30, so the main window
            ' narrows by 30; a shrinking companion gives a negative delta and widens it.
            companionWidthDelta = _companionWidthDelta * scale
            _companionWidthDelta = 0
        End SyncLock
        ' The main window is read and set through its native handle, here on the timer thread.
        Dim mainWindowData As WindowPosition = _nativeApi.GetWindowPosition(_mainWindow.WindowHandle)
        Dim reducedWidth As Integer = CInt(mainWindowData.Width - companionWidthDelta)
        Dim newMainWindowData As New WindowPosition(mainWindowData.Left, mainWindowData.Top, reducedWidth, mainWindowData.Height)
        _nativeApi.SetWindowPosition(_mainWindow.WindowHandle, newMainWindowData)
        ' After another _delay ms, reattaches the main-window handler that
        ' OnCompanionWindowSizeChanged detached; removing before adding keeps a single
        ' subscription.
        DelayAction(Sub()
                        Dim mainWindow As IAmAWindow = _mainWindow
                        If _isMonitoringActive AndAlso mainWindow IsNot Nothing Then
                            RemoveHandler mainWindow.WindowSizeChanged, AddressOf OnMainWindowSizeChanged
                            AddHandler mainWindow.WindowSizeChanged, AddressOf OnMainWindowSizeChanged
                        End If
                    End Sub)
    End Sub

    Private Sub DelayAction(action As Action)
        Task.Run(Sub()
                     ' The task is not awaited, and the action runs on this pool thread, not on
                     ' the dispatcher.
                     System.Threading.Thread.Sleep(_delay)
                     action.Invoke()
                 End Sub)
    End Sub

    Private Sub OnMainResizeDelayElapsed(sender As Object, e As ElapsedEventArgs)
        _mainResizeDelayTimer.Stop()
        ' When windows aren't measured in logical pixels due to display scaling options
        ' on the computer then we need to include in the equation
        Dim scale As Double = GetDisplayScalingFactor()
        Dim mainWidthDelta As Double
        SyncLock _mainDeltaLock
            mainWidthDelta = _mainWidthDelta * scale
            _mainWidthDelta = 0
        End SyncLock
        ' Companion geometry is read and written synchronously through the dispatcher, since the
        ' companion is a WPF Window.
        GetDispatcher.Invoke(Sub()
                                 Dim companionWindowData As WindowPosition = _nativeApi.GetWindowPosition(_companionWindow)
                                 ' Moving the left edge and cutting the width by the same delta
                                 ' holds the right edge. Example: main grows 30 at scale 1.25,
                                 ' giving 37.5; left 1000 becomes CInt(1037.5)=1038, width 400
                                 ' becomes CInt(362.5)=362, and the right edge stays at 1400.
                                 Dim leftMove As Integer = CInt(companionWindowData.Left + mainWidthDelta)
                                 Dim reducedWidth As Integer = CInt(companionWindowData.Width - mainWidthDelta)
                                 Dim newCompanionWindowdata As New WindowPosition(leftMove, companionWindowData.Top, reducedWidth, companionWindowData.Height)
                                 _nativeApi.SetWindowPosition(_companionWindow, newCompanionWindowdata)
                                 ' Reattaches the companion handler that OnMainWindowSizeChanged
                                 ' detached, but only while monitoring is still active.
                                 DelayAction(Sub()
                                                 Dim companionWindow As Window = _companionWindow
                                                 If _isMonitoringActive AndAlso companionWindow IsNot Nothing Then
                                                     RemoveHandler companionWindow.SizeChanged, AddressOf OnCompanionWindowSizeChanged
                                                     AddHandler companionWindow.SizeChanged, AddressOf OnCompanionWindowSizeChanged
                                                 End If
                                             End Sub)
                             End Sub)
    End Sub

    Private Function GetDispatcher() As IDispatcherWrapper
        If _dispatcher IsNot Nothing Then
            Return _dispatcher
        Else
            ' When no dispatcher was injected, a new wrapper is created on each call.
            Return New DispatcherWrapper(_companionWindow.Dispatcher)
        End If
    End Function

    Private Sub OnCompanionWindowSizeChanged(sender As Object, e As SizeChangedEventArgs)
        ' After StopMonitoringForResize both windows are Nothing, and stopping again removes any
        ' handler that remains.
        If _companionWindow Is Nothing OrElse _mainWindow Is Nothing Then
            StopMonitoringForResize()
            Return
        End If
        Dim widthDelta As Double = e.NewSize.Width - e.PreviousSize.Width
        Dim newPosition As New Rect(_companionWindow.Left, _companionWindow.Top, e.NewSize.Width, e.NewSize.Height)
        ' Only a resize that keeps the right, top and bottom fixed, meaning a left-edge drag, is
        ' forwarded; any other move or resize only updates the baseline.
        If newPosition.Right = _oldCompanionWindowPosition.Right AndAlso newPosition.Top = _oldCompanionWindowPosition.Top AndAlso newPosition.Bottom = _oldCompanionWindowPosition.Bottom AndAlso widthDelta <> 0 AndAlso _isMonitoringActive Then
            ' Detached so the main window's induced resize is ignored until DelayAction reattaches
            ' the handler.
            RemoveHandler _mainWindow.WindowSizeChanged, AddressOf OnMainWindowSizeChanged
            _companionResizeDelayTimer.Stop()
            SyncLock _companionDeltaLock
                _companionWidthDelta += widthDelta
            End SyncLock
            _companionResizeDelayTimer.Start()
        End If
        RememberCompanionWindowPosition()
    End Sub

    Private Function GetDisplayScalingFactor() As Double
        Dim scale As Double = 1
        Try
            ' The native call runs on the dispatcher thread; if it throws, the default scale of 1
            ' is returned.
            GetDispatcher.Invoke(Sub() scale = _nativeApi.GetDisplayScalingFactor())
        Catch ex As Exception

        End Try
        Return scale
    End Function

    Private Sub OnMainWindowSizeChanged(sender As Object, e As WindowSizeChangedEventArgs)
        Console.WriteLine("MainWindow Resize")
        ' Changes with no width delta, such as height-only resizes, are ignored.
        If e.WidthDelta = 0 OrElse _isMonitoringActive = False Then
            Return
        End If

        ' Detached so the companion's induced resize is not fed back into the main window.
        RemoveHandler _companionWindow.SizeChanged, AddressOf OnCompanionWindowSizeChanged
        _mainResizeDelayTimer.Stop()
        SyncLock _mainDeltaLock
            _mainWidthDelta += e.WidthDelta
        End SyncLock
        _mainResizeDelayTimer.Start()
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        If _isDisposedValue Then
            Return
        End If
        ' Only the two timers are disposed here; window handlers are removed by
        ' StopMonitoringForResize.
        If disposing Then
            If _companionResizeDelayTimer IsNot Nothing Then
                _companionResizeDelayTimer.Dispose()
            End If
            If _mainResizeDelayTimer IsNot Nothing Then
                _mainResizeDelayTimer.Dispose()
            End If
        End If
        _isDisposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
End Class

''' <summary>
''' Carries a window's width and height change; only WidthDelta is used by the monitor.
''' </summary>
Public Class WindowSizeChangedEventArgs
    Inherits EventArgs

    Private _widthDelta As Double
    Private _heightDelta As Double

    Public ReadOnly Property WidthDelta As Double
        Get
            Return _widthDelta
        End Get
    End Property

    Public ReadOnly Property HeightDelta As Double
        Get
            Return _heightDelta
        End Get
    End Property

    Public Sub New(widthDelta As Double, heightDelta As Double)
        _widthDelta = widthDelta
        _heightDelta = heightDelta
    End Sub
End Class

''' <summary>
''' Its handle is passed to the native position calls, and its WindowSizeChanged event feeds the
''' monitor.
''' </summary>
Public Interface IAmAWindow

    ReadOnly Property WindowHandle As IntPtr

    Property WindowState As WindowState

    Event WindowSizeChanged(sender As Object, e As WindowSizeChangedEventArgs)

    Sub ReleaseInstance()
End Interface
