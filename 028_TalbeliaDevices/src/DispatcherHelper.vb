' Marshals actions onto the UI dispatcher from UIDispatcherLocator. The "IfNecessary" variants run
' the action inline when the caller already owns that dispatcher, and otherwise invoke it
' synchronously or queue it. DispatchAsync always queues.
Imports System.Windows.Threading
Imports Obdedex.MeasurementFramework.Measurement

Public NotInheritable Class DispatcherHelper
  Private Sub New()
  End Sub

  Public Shared Sub DispatchInvokeIfNecessary(action As Action)
    Dim uiDispatcher As Dispatcher = UIDispatcherLocator.UIDispatcher
    If Not uiDispatcher.CheckAccess() Then
      uiDispatcher.Invoke(action)
      Return
    End If
    action.Invoke()
  End Sub

  Public Shared Sub DispatchAsyncIfNecessary(action As Action)
    Dim uiDispatcher As Dispatcher = UIDispatcherLocator.UIDispatcher
    If Not uiDispatcher.CheckAccess() Then
      uiDispatcher.BeginInvoke(action)
      Return
    End If
    action.Invoke()
  End Sub

  Public Shared Sub DispatchAsync(action As Action)
    UIDispatcherLocator.UIDispatcher.BeginInvoke(action)
  End Sub

  Public Shared Sub DoEvents()
    Dim emptyAction As Action = Sub()
                                End Sub
    ' Blocks until the dispatcher reaches Background priority, so queued work of higher priority
    ' runs before this returns.
    UIDispatcherLocator.UIDispatcher.Invoke(emptyAction, DispatcherPriority.Background)
  End Sub
End Class
