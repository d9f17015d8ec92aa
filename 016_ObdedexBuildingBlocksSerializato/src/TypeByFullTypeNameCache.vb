Imports System.Collections.Concurrent

''' <summary>
''' Thread-safe map from an assembly-qualified type name to the resolved Type.
''' </summary>
Public Class TypeByFullTypeNameCache
    Inherits ConcurrentDictionary(Of String, Type)
End Class
