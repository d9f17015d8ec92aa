' Indexes translation entries by their executable file name, which is stored as the key in upper
' case.
Imports System.Collections.ObjectModel

''' <summary>
'''     A Collection of Translations
''' </summary>
Public Class ApplicationNameTranslationCollection
    Inherits KeyedCollection(Of String, ApplicationNameTranslationEntry)
    Protected Overrides Function GetKeyForItem(item As ApplicationNameTranslationEntry) As String
        If item Is Nothing Then
            Throw New ArgumentNullException("item")
        End If
        ' Invariant upper-casing makes "Tool" and "tool" the same key, so adding both throws a
        ' duplicate-key error.
        Return item.ExecutableFileNameWithoutExtension.ToUpperInvariant()
    End Function
End Class
