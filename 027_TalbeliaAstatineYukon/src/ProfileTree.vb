' Holds a parsed profile catalogue: header values from the converter plus its top-level entries,
' already sorted by order. The entries are exposed through a read-only wrapper around the supplied
' list, which is not copied.
Imports System.Collections.ObjectModel
Imports System.Collections.Generic

Public Class ProfileTree
    Public ReadOnly Property SchemaVersion As String
    Public ReadOnly Property FileVersion As String
    Public ReadOnly Property ReleaseDate As Date
    Public ReadOnly Property Entries As ReadOnlyCollection(Of ProfileTreeEntryBase)

    Public Sub New(schemaVersion As String, fileVersion As String, releaseDate As Date, entries As IList(Of ProfileTreeEntryBase))
        Me.SchemaVersion = schemaVersion
        Me.FileVersion = fileVersion
        Me.ReleaseDate = releaseDate
        Me.Entries = New ReadOnlyCollection(Of ProfileTreeEntryBase)(entries)
    End Sub
End Class
