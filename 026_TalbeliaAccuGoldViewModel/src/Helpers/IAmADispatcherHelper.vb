' UI-thread dispatcher helper: it can be initialized and reset, queues actions onto the UI thread,
' or runs them asynchronously as a DispatcherOperation.
Imports System.Windows.Threading

Namespace Helpers
Public Interface IAmADispatcherHelper
    Sub CheckBeginInvokeOnUI(action As Action)
    Sub Initialize()
    Sub Reset()
    Function RunAsync(action As Action) As DispatcherOperation
End Interface
End Namespace
