' Exposes the MVVM Light dispatcher helper through an instance interface, so callers can marshal
' actions onto the UI thread while depending only on IAmADispatcherHelper. Initialize has to run
' on the UI thread before the other calls.
Imports System.Windows.Threading

Namespace Helpers
Public Class DispatcherHelper
  Implements IAmADispatcherHelper

  Public Sub Initialize() Implements IAmADispatcherHelper.Initialize
    GalaSoft.MvvmLight.Threading.DispatcherHelper.Initialize()
  End Sub

  Public Sub CheckBeginInvokeOnUI(ByVal action As System.Action) Implements IAmADispatcherHelper.CheckBeginInvokeOnUI
    GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(action)
  End Sub

  Public Sub Reset() Implements IAmADispatcherHelper.Reset
    GalaSoft.MvvmLight.Threading.DispatcherHelper.Reset()
  End Sub

  Function RunAsync(ByVal action As System.Action) As DispatcherOperation Implements IAmADispatcherHelper.RunAsync
    Return GalaSoft.MvvmLight.Threading.DispatcherHelper.RunAsync(action)
  End Function
End Class
End Namespace
