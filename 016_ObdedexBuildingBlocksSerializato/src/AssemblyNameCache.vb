Imports System.Collections.Concurrent
Imports System.Reflection

Friend Class AssemblyNameCache
    Inherits ConcurrentDictionary(Of Assembly, AssemblyNameParts)

    ''' <summary>
    ''' TryAdd keeps any existing entry, so adding the same assembly again reuses the first parts
    ''' object.
    ''' </summary>
    Public Sub Add(assembly As Assembly)
        TryAdd(assembly, New AssemblyNameParts(assembly))
    End Sub
End Class
