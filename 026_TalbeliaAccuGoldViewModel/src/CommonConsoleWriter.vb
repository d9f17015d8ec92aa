Imports System.Collections.Concurrent
Imports System.Runtime.CompilerServices
Imports GalaSoft.MvvmLight.Command

''' <summary>
''' Internal logic to manage enhanced console output.
''' </summary>
''' <summary>
''' Shared-only helper; the private constructor blocks instances. The concurrent queue lets callers
''' on any thread queue messages.
''' </summary>
Public NotInheritable Class CommonConsoleWriter
    Private Shared _cach As New ConcurrentQueue(Of String)

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Write detail debug output.
    ''' </summary>
    ''' <param name="msg">Message to be routed to console.</param>
    Public Shared Sub DebugWrite(ByVal msg As String)
        Write(msg)
    End Sub
    ''' <summary>
    ''' Queues "name: ms", e.g. "Load: 42". If the action throws, nothing is queued and the
    ''' exception propagates.
    ''' </summary>
    Public Shared Sub DebugLogTiming(ByVal method As Action, ByVal methodName As String)
        Dim timer = Stopwatch.StartNew()
        method.Invoke()
        timer.Stop()
        Write(methodName & ": " & timer.ElapsedMilliseconds.ToString)
    End Sub

    ''' <summary>
    ''' Generic ordinary message.
    ''' 
    ''' Queue the specific message for debugging purposes.
    ''' </summary>
    ''' <param name="msg">Message to be routed to console.</param>
    Private Shared Sub Write(ByVal msg As String)
        _cach.Enqueue(msg)
    End Sub

    Public Shared Sub OutputLog()
        If _cach Is Nothing Then
            Exit Sub
        End If
        For Each msg As String In _cach
        Next
        Dim dequeuedMessage = String.Empty
        ' Drains the queue one entry at a time until empty; entries queued by other threads during
        ' the loop are removed too.
        Do While Not _cach.IsEmpty
            _cach.TryDequeue(dequeuedMessage)
        Loop
    End Sub


    ''' <summary>
    ''' Force output of all queued messages.
    ''' </summary>
    Public Shared Sub Flush()
        OutputLog()
    End Sub
End Class

''' <summary>
''' What is has significance to the future.
''' 
''' Changes of activities that are: expected to happen over next periodtime (seconds).
''' </summary>
Public Class FutureTask
    ''' <summary>
    ''' Only one pending task exists. A later SetTask while it waits replaces the action, not the
    ''' delay already running.
    ''' </summary>
    Private _taskMilliSecondsDelay As Integer
    Private _task As Task
    Private _action As Action

    ''' <summary>
    ''' Example: SetTask(a, 500) and then SetTask(b, 100) 200 ms later runs only b, about 500 ms
    ''' after the first call.
    ''' </summary>
    Public Sub SetTask(ByVal a As Action, ByVal milliseconds As Integer)
        _action = a
        _taskMilliSecondsDelay = milliseconds
        EnsureTask()
    End Sub

    ''' <remarks>
    ''' https://stackoverflow.com/questions/40122534/which-is-a-better-way-to-delay-execution-in-method-task-delay-or-thread-sleep
    ''' </remarks>
    Private Sub EnsureTask() 
        If _task Is Nothing OrElse _task.IsCompleted Then
            _task = Task.Run(Sub()
                                 Task.Delay(_taskMilliSecondsDelay).Wait()
                                 ' _action is read after the delay, so the latest action set is
                                 ' the one dispatched.
                                 Talbelia.Devices.DispatcherHelper.DispatchAsyncIfNecessary(_action)
                             End Sub)
        End If
    End Sub
End Class
