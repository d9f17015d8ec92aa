' Caches AssemblyNameParts values keyed only by their Name. The indexer, Contains and TryAdd take
' the parts object and derive the key through the shared GetKeyForItem.
Imports System.Collections.Concurrent

Public Class AssemblyVersionCache
    Inherits ConcurrentDictionary(Of String, AssemblyNameParts)

    Default Overloads ReadOnly Property Item(ByVal i As AssemblyNameParts) As AssemblyNameParts
        Get
            ' A Name that is not cached makes the base indexer throw KeyNotFoundException.
            Return MyBase.Item(GetKeyForItem(i))
        End Get
    End Property

    Public Sub New()
    End Sub

    Protected Function GetKeyForItem(ByVal i As AssemblyNameParts) As String
        Return i.Name
    End Function

    Public Overloads Function Contains(ByVal i As AssemblyNameParts) As Boolean
        Dim key As String = GetKeyForItem(i)
        Return Me.ContainsKey(key)
    End Function

    Public Overloads Function TryAdd(ByVal i As AssemblyNameParts) As Boolean
        Dim res As Boolean = True
        Dim key As String = GetKeyForItem(i)
        ' An entry with the same Name but different other parts is not stored twice, and the
        ' earlier one is kept.
        If Me.ContainsKey(key) Then
            res = False
        Else
            ' If another thread adds the key after the check, its entry stays and False is returned.
            res = MyBase.TryAdd(key, i)
        End If
        Return res
    End Function

End Class
