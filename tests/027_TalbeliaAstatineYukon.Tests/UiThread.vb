Imports System.Collections.Concurrent
Imports GalaSoft.MvvmLight.Threading
Imports Talbelia.Yukon.YukonClient.Contracts

''' <summary>
''' The thread that DispatcherHelper is initialized on, as the program's UI thread; it runs what
''' is posted to it in order.
''' </summary>
Friend NotInheritable Class UiThread
    ''' <summary>
    ''' Actions wait here until the thread from StartThread takes them. BlockingCollection lets any
    ''' thread call Add, and it lets the consumer block while nothing is queued. Its default store
    ''' is a queue, so actions run one at a time in the order they were posted. Nothing ever
    ''' completes the collection, so the consuming loop runs for the life of the process.
    ''' </summary>
    Private Shared ReadOnly _work As New BlockingCollection(Of Action)
    ''' <summary>
    ''' Lazy's default thread-safe mode runs StartThread once, even if several threads read Post or
    ''' ManagedThreadId at the same moment, so only one consumer thread ever exists.
    ''' </summary>
    Private Shared ReadOnly _started As New Lazy(Of Thread)(AddressOf StartThread)

    ''' <summary>
    ''' The tests compare a handler's current thread id with this value. Reading it starts the
    ''' thread if nothing has been posted yet.
    ''' </summary>
    Public Shared ReadOnly Property ManagedThreadId As Integer
        Get
            Return _started.Value.ManagedThreadId
        End Get
    End Property

    Public Shared Sub Post(action As Action)
        ' The thread is forced to exist before the action is queued. Without this, the first
        ' action would sit in _work with no consumer to run it.
        Dim ignored = _started.Value
        _work.Add(action)
    End Sub

    Private Shared Function StartThread() As Thread
        ' The caller of StartThread blocks on this event until the new thread has run
        ' DispatcherHelper.Initialize. Lazy.Value therefore returns only after the helper knows
        ' its UI thread.
        Dim ready As New ManualResetEventSlim
        Dim thread = New Thread(Sub()
                                    DispatcherHelper.Initialize()
                                    ready.Set()
                                    ' GetConsumingEnumerable removes each action as it yields it
                                    ' and blocks while the collection is empty. The background
                                    ' flag keeps this endless loop from holding the process open.
                                    For Each action In _work.GetConsumingEnumerable()
                                        action()
                                    Next
                                End Sub) With {.IsBackground = True}
        thread.Start()
        ' Skipping this wait would let code read the thread before Initialize ran. A dispatcher
        ' could then call DispatcherHelper before it has a dispatcher.
        ready.Wait()
        Return thread
    End Function
End Class

''' <summary>
''' The client's reports, raised again from the UI thread. The dispatchers hand a report from
''' another thread to DispatcherHelper.CheckBeginInvokeOnUI, whose Dispatcher.BeginInvoke(Delegate,
''' Object()) Mono does not implement; from the UI thread they raise it at once, as on Windows.
''' </summary>
Friend NotInheritable Class UiThreadReports
    Implements IReportAYukonState, IReportYukonSettings, IRecordMeasurements, IReportBatteryData,
        IReportPendingSleepTimeData, IReportTriggerModeData, IReportZeroStabilizingCountdownDurationData

    ''' <summary>
    ''' The client is kept only so that StartRecording and StopRecording can reach it. The reports
    ''' arrive through the handlers the constructor adds.
    ''' </summary>
    Private ReadOnly _client As IAmAYukonClient

    Public Event StateChanged As EventHandler(Of YukonStateChangedEventArgs) Implements IReportAYukonState.StateChanged
    Public Event SettingsChanged As EventHandler(Of YukonSettingsChangedEventArgs) Implements IReportYukonSettings.SettingsChanged
    Public Event NewExposureStarted As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.NewExposureStarted
    Public Event RealTimeValuesUpdated As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.RealTimeValuesUpdated
    Public Event FinishedMeasurement As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.FinishedMeasurement
    Public Event BatteryDataChanged As EventHandler(Of YukonDataEventArgs) Implements IReportBatteryData.BatteryDataChanged
    Public Event PendingSleepTimeDataChanged As EventHandler(Of YukonDataEventArgs) Implements IReportPendingSleepTimeData.PendingSleepTimeDataChanged
    Public Event TriggerModeDataChanged As EventHandler(Of YukonDataEventArgs) Implements IReportTriggerModeData.TriggerModeDataChanged
    Public Event ZeroStabilizingCountdownDurationDataChanged As EventHandler(Of YukonDataEventArgs) Implements IReportZeroStabilizingCountdownDurationData.ZeroStabilizingCountdownDurationDataChanged

    ''' <summary>
    ''' Each handler posts a RaiseEvent to UiThread and passes on the client's sender and arguments
    ''' unchanged. Subscribers such as the dispatchers therefore run with UiThread as their current
    ''' thread, whichever thread the client raised on.
    ''' </summary>
    Public Sub New(client As IAmAYukonClient)
        _client = client
        ' The event is raised inside the posted action, not in this handler. Raising it here would
        ' run subscribers on the client's thread.
        AddHandler client.StateChanged, Sub(s, e) UiThread.Post(Sub() RaiseEvent StateChanged(s, e))
        AddHandler client.SettingsChanged, Sub(s, e) UiThread.Post(Sub() RaiseEvent SettingsChanged(s, e))
        AddHandler client.NewExposureStarted, Sub(s, e) UiThread.Post(Sub() RaiseEvent NewExposureStarted(s, e))
        AddHandler client.RealTimeValuesUpdated, Sub(s, e) UiThread.Post(Sub() RaiseEvent RealTimeValuesUpdated(s, e))
        AddHandler client.FinishedMeasurement, Sub(s, e) UiThread.Post(Sub() RaiseEvent FinishedMeasurement(s, e))
        AddHandler client.BatteryDataChanged, Sub(s, e) UiThread.Post(Sub() RaiseEvent BatteryDataChanged(s, e))
        AddHandler client.PendingSleepTimeDataChanged, Sub(s, e) UiThread.Post(Sub() RaiseEvent PendingSleepTimeDataChanged(s, e))
        AddHandler client.TriggerModeDataChanged, Sub(s, e) UiThread.Post(Sub() RaiseEvent TriggerModeDataChanged(s, e))
        AddHandler client.ZeroStabilizingCountdownDurationDataChanged, Sub(s, e) UiThread.Post(Sub() RaiseEvent ZeroStabilizingCountdownDurationDataChanged(s, e))
    End Sub

    ''' <summary>
    ''' Commands go straight to the client on the caller's thread. Only the reports are moved to
    ''' UiThread.
    ''' </summary>
    Public Sub StartRecording() Implements IRecordMeasurements.StartRecording
        _client.StartRecording()
    End Sub

    Public Sub StopRecording() Implements IRecordMeasurements.StopRecording
        _client.StopRecording()
    End Sub
End Class
