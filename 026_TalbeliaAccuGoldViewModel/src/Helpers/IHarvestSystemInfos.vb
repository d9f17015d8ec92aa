' Collects system information into a single string.
Namespace Helpers
Public Interface IHarvestSystemInfos
    Function GetSystemInfos() As String
End Interface
End Namespace
