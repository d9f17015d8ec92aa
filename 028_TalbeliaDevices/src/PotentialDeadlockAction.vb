' Runs an action on a separate thread and blocks the caller until the action finishes or a timeout
' runs out, two seconds by default. The worker stores any exception it throws. After the wait, the
' caller either gets a TimeoutException, gets that stored exception rethrown, or returns normally.
Imports System.Threading

Public Class PotentialDeadlockAction

   Private Const StandardTimeoutInMilliSeconds As Integer = 2000

   Private ReadOnly _timeOutInMilliSeconds As Integer
   Private _action As Action
   Private _worker As Thread
   Private _exception As Exception

   Private Sub New(timeOutInMilliSeconds As Integer)
      _timeOutInMilliSeconds = timeOutInMilliSeconds
   End Sub

   Public Shared Sub Run(a As Action)
      Run(a, StandardTimeoutInMilliSeconds)
   End Sub

   Public Shared Sub Run(a As Action, timeOutInMilliSeconds As Integer)
      ' A fresh instance per call keeps the worker, action and captured exception separate between
      ' concurrent runs.
      Dim pd As New PotentialDeadlockAction(timeOutInMilliSeconds) With {._action = a}
      pd.StartAction()
   End Sub

   Private Sub StartAction()
      If TryAction() = False Then
         Throw New TimeoutException()
      End If
      If _exception IsNot Nothing Then
         Throw _exception
      End If
   End Sub

   Private Function TryAction() As Boolean
      StartNewWorker()
      Return MonitorWorker()
   End Function

   Private Sub StartNewWorker()
      _worker = New Thread(AddressOf OnDoWork)
      _worker.Start()
   End Sub

   Private Function MonitorWorker() As Boolean
      ' Polls every 100 ms, so the wait can exceed the timeout by up to one sleep; on expiry the
      ' worker is aborted and False returned.
      Dim time_start = DateTime.Now
      Dim timeout As TimeSpan = TimeSpan.FromMilliseconds(_timeOutInMilliSeconds)

      Do
         If _worker.IsAlive = False Then
            Return True
         End If
         Thread.Sleep(100)
      Loop While (DateTime.Now - time_start) < timeout

      _worker.Abort()
      Return False
   End Function

   Private Sub OnDoWork()
      Try
         _action.Invoke()
      Catch exception As Exception
         _exception = exception
      End Try
   End Sub

End Class
