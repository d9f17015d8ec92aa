Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Threading
Imports GalaSoft.MvvmLight.Threading
Imports Talbelia.AccuGold.ViewModel

''' <summary>
''' The program's UI thread for the device tests: DispatcherHelper is initialized on it, and it
''' runs what is posted to it in order, so DispatcherHelper.CheckBeginInvokeOnUI runs inline there.
''' </summary>
Friend NotInheritable Class DeviceUiThread
    Private Shared ReadOnly _work As New BlockingCollection(Of Action)
    Private Shared ReadOnly _thread As New Lazy(Of Thread)(AddressOf StartThread)

    ''' <summary>What the posted work threw (the UI thread goes on, as a dispatcher does).</summary>
    Public Shared ReadOnly Errors As New ConcurrentQueue(Of Exception)

    Public Shared Sub Post(action As Action)
        Dim ignored = _thread.Value
        _work.Add(action)
    End Sub

    ''' <summary>Runs the action on the UI thread, waits for it and rethrows what it threw.</summary>
    Public Shared Sub Run(action As Action)
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim()
            Post(Sub()
                     Try
                         action()
                     Catch ex As Exception
                         failure = ex
                     Finally
                         done.Set()
                     End Try
                 End Sub)
            If Not done.Wait(10000) Then Throw New TimeoutException("The UI thread is blocked")
        End Using
        If failure IsNot Nothing Then Throw New TargetInvocationException(failure)
    End Sub

    ''' <summary>Makes this thread DispatcherHelper's UI thread (again, if another test took it).</summary>
    Public Shared Sub TakeOverDispatcherHelper()
        Run(Sub()
                If DispatcherHelper.UIDispatcher Is Nothing OrElse DispatcherHelper.UIDispatcher.Thread IsNot Thread.CurrentThread Then
                    DispatcherHelper.Reset()
                    DispatcherHelper.Initialize()
                End If
            End Sub)
    End Sub

    ''' <summary>
    ''' The reports of the client and of the Wi-Fi decorator (which reports Connecting from the
    ''' connecting thread), raised again from the UI thread, one handler at a time. Their threads
    ''' hand them to 027's dispatchers, whose DispatcherHelper.CheckBeginInvokeOnUI calls
    ''' Dispatcher.BeginInvoke(Delegate, Object()), which Mono does not implement; from the UI
    ''' thread they run at once, as on Windows. Handlers added later (while connecting) stay as they are.
    ''' </summary>
    Public Shared Sub RaiseClientEventsOnUiThread(model As YukonDeviceModel)
        Const Flags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim wrap = GetType(DeviceUiThread).GetMethod(NameOf(OnUiThread), BindingFlags.NonPublic Or BindingFlags.Static)
        For Each source In {"_yukonClient", "_wifiYukonClientDecorator"}.Select(Function(x) GetType(YukonDeviceModel).GetField(x, Flags).GetValue(model)).Where(Function(x) x IsNot Nothing)
            For Each field In source.GetType().GetFields(Flags)
                If Not field.FieldType.IsGenericType OrElse field.FieldType.GetGenericTypeDefinition() IsNot GetType(EventHandler(Of )) Then Continue For
                Dim handlers = DirectCast(field.GetValue(source), [Delegate])
                If handlers Is Nothing Then Continue For
                field.SetValue(source, wrap.MakeGenericMethod(field.FieldType.GetGenericArguments()).Invoke(Nothing, {handlers}))
            Next
        Next
    End Sub

    Private Shared Function OnUiThread(Of T)(handlers As [Delegate]) As EventHandler(Of T)
        Return Sub(sender, e)
                   For Each handler In handlers.GetInvocationList()
                       Post(Sub() DirectCast(handler, EventHandler(Of T))(sender, e))
                   Next
               End Sub
    End Function

    Private Shared Function StartThread() As Thread
        Dim thread = New Thread(Sub()
                                    For Each action In _work.GetConsumingEnumerable()
                                        Try
                                            action()
                                        Catch ex As Exception
                                            Errors.Enqueue(ex)
                                        End Try
                                    Next
                                End Sub) With {.IsBackground = True, .Name = "UI"}
        thread.Start()
        Return thread
    End Function
End Class

''' <summary>Runs UI work inline; there is no dispatcher in a test.</summary>
Friend Class InlineDispatcher
    Implements Helpers.IAmADispatcherHelper
    Public Sub CheckBeginInvokeOnUI(action As Action) Implements Helpers.IAmADispatcherHelper.CheckBeginInvokeOnUI
        action()
    End Sub
    Public Sub Initialize() Implements Helpers.IAmADispatcherHelper.Initialize
    End Sub
    Public Sub Reset() Implements Helpers.IAmADispatcherHelper.Reset
    End Sub
    Public Function RunAsync(action As Action) As DispatcherOperation Implements Helpers.IAmADispatcherHelper.RunAsync
        action()
        Return Nothing
    End Function
End Class
