' Stores and loads Boolean runtime settings by string key.
Namespace Helpers
Public Interface IHoldRuntimeSettings
    Sub Store(ByVal key As String, ByVal value As Boolean)
    Function Load(ByVal key As String) As Boolean
End Interface
End Namespace
