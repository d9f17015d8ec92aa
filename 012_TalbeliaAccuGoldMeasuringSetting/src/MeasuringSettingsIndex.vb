' Keeps a collection of measuring settings sets behind an index interface, handing persistence to
' an entity repository. Lookups by id load every set through GetAll and search the list in memory,
' then write the single result back to the repository. The path-based constructor builds a
' JSON-backed repository over an injectable file system, while the other constructor accepts any
' repository.
Imports System.IO
Imports System.IO.Abstractions
Imports Talbelia.Yukon.YukonClient.Contracts.Dto.Settings
Imports Talbelia.AccuGold.MeasuringSettings.Exceptions
Imports Talbelia.AccuGold.Journal.Persistence
Imports Formatting = Newtonsoft.Json.Formatting
Imports JsonSerializer = Newtonsoft.Json.JsonSerializer
Imports Talbelia.Astatine.Yukon

Public Class MeasuringSettingsIndex
    Implements IMeasuringSettingsIndex

    ''' <summary>
    ''' Built from the user's roaming application data folder; being shared, it is independent of
    ''' the directory passed to any instance.
    ''' </summary>
    Public Shared ReadOnly SettingsProfilesDirectory As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Talbelia", "Accu-Gold 3", "MeasuringSettings")

    Private ReadOnly _yukonSettingsConverter As YukonSettingsConverter

    Private ReadOnly _storage As IEntityRepository(Of MeasuringSettingsSet)

    Public Sub New(directoryPath As String, fileSystem As IFileSystem)
        ' Chains to the repository constructor, which assigns the storage before this constructor
        ' sets anything else.
        Me.New(New MeasuringSettingsJsonStorage(fileSystem, directoryPath))

        Me._yukonSettingsConverter = New YukonSettingsConverter()
    End Sub

    Public Sub New(storage As IEntityRepository(Of MeasuringSettingsSet))
        Me._storage = storage
    End Sub

    Public Async Function Delete(id As Guid) As Task Implements IMeasuringSettingsIndex.Delete
        ' An id that matches no set makes Delete return without error.
        Dim item = (Await Me.GetAll()).FirstOrDefault(Function(x) x.Id = id)
        If item IsNot Nothing Then
            Try
                Await Me._storage.Delete(item)
            Catch e As MeasuringSettingsException
                Throw
            End Try
        End If
    End Function

    Public Async Function Initialize() As Task Implements IMeasuringSettingsIndex.Initialize
        Await Me._storage.Initialize()
    End Function

    Public Async Function AddOrUpdate(measuringSettingsSet As MeasuringSettingsSet) As Task Implements IMeasuringSettingsIndex.AddOrUpdate
        Await Me._storage.AddOrUpdateItem(measuringSettingsSet)
    End Function

    Public Async Function GetAll() As Task(Of IEnumerable(Of MeasuringSettingsSet)) Implements IMeasuringSettingsIndex.GetAll
        Dim items = Await Me._storage.GetAll()

        ' Materializing the repository's sequence gives callers a list that later storage changes
        ' do not re-enumerate.
        Return items.ToList()
    End Function

    Public Async Function EditTitle(id As Guid, title As String) As Task
        Dim items = Await Me.GetAll()
        Dim measuringSettingsSet = items.FirstOrDefault(Function(x) x.Id = id)
        If measuringSettingsSet Is Nothing Then
            ' Unlike Delete, an unknown id here is an error rather than a no-op.
            Throw New MeasuringSettingsException("MeasuringSettingsSet not found")
        End If

        ' The title is changed on the instance returned by GetAll, and AddOrUpdateItem then writes
        ' that instance back under its existing id.
        measuringSettingsSet.Title = title
        Await Me._storage.AddOrUpdateItem(measuringSettingsSet)
    End Function
End Class
