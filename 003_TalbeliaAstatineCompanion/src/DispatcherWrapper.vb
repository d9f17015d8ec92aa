Imports System.Windows.Threading

''' <summary>
''' Passes the calls on to a WPF dispatcher.
''' </summary>
Public Class DispatcherWrapper
    Implements IDispatcherWrapper

    ''' <summary>
    ''' The dispatcher that every call is passed to, set once in the constructor.
    ''' </summary>
    Private ReadOnly _dispatcher As Dispatcher

    Public Sub New(dispatcher As Dispatcher)
        _dispatcher = dispatcher
    End Sub

    ''' <summary>
    ''' Comparing this with the current thread tells whether code already runs on the dispatcher's
    ''' thread.
    ''' </summary>
    Public ReadOnly Property Thread As System.Threading.Thread Implements IDispatcherWrapper.Thread
        Get
            Return _dispatcher.Thread
        End Get
    End Property

    ''' <summary>
    ''' Queues the action and returns at once; Invoke waits until the action has run.
    ''' </summary>
    Public Function BeginInvoke(action As Action) As DispatcherOperation Implements IDispatcherWrapper.BeginInvoke
        Return _dispatcher.BeginInvoke(action)
    End Function

    Public Sub Invoke(action As Action) Implements IDispatcherWrapper.Invoke
        _dispatcher.Invoke(action)
    End Sub

    ''' <summary>
    ''' The frame is passed to the callback as its argument.
    ''' </summary>
    Public Sub Invoke(action As DispatcherOperationCallback, frame As DispatcherFrame) Implements IDispatcherWrapper.Invoke
        _dispatcher.Invoke(action, frame)
    End Sub
End Class
