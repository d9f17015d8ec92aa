' Abstracts a WPF dispatcher so its thread and its synchronous and asynchronous invocation can be
' supplied or replaced.
Imports System.Windows.Threading

Public Interface IDispatcherWrapper

    ReadOnly Property Thread As System.Threading.Thread

    Function BeginInvoke(action As Action) As DispatcherOperation

    Sub Invoke(action As Action)

    Sub Invoke(action As DispatcherOperationCallback, frame As DispatcherFrame)

End Interface
