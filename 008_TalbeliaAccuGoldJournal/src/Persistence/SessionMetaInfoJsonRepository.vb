' Keeps a list of session meta-information as JSON in the newest index file of a directory, behind
' the generic repository interface. Init creates the directory, plus an empty index file if it has
' no JSON files. Reads go through GetJournalContainer, which loads the newest file once and then
' serves the in-memory cache to every later call. Adds and deletes change the cached list and then
' rewrite the newest file. If an add fails to write, the whole list goes to a freshly named file,
' which then ranks as newest because its name is tick-based.
Imports System.IO.Abstractions
Imports Newtonsoft.Json
Imports Talbelia.AccuGold.Journal.Exceptions

Namespace Persistence

Public Class SessionMetaInfoJsonRepository

  Implements IRepository(Of SessionMetaInfoJsonSchema)


  ''' <summary>
  ''' Stays Nothing until the first load; after that every call reads this object, so edits made to
  ''' the files by anything else are not seen.
  ''' </summary>
  Private _containerCache As JournalContainerJsonSchema
  Private ReadOnly _fileSystem As IFileSystemWrapper
  Private ReadOnly _directory As String
  Private Shared ReadOnly _log As New Obdedex.LogWrapper.Logger

  Public Sub New(fileSystem As IFileSystemWrapper, directory As String)
    _fileSystem = fileSystem
    _directory = directory

  End Sub


  ''' <summary>
  ''' Errors are logged and swallowed, so the returned task always completes successfully; a missing
  ''' index file is also created lazily by GetLastUpdatedIndexFilePath on the first load.
  ''' </summary>
  Public Function Init() As Task Implements IRepository(Of SessionMetaInfoJsonSchema).Init
    Try
      _fileSystem.CreateDirectory(_directory)
      Dim directoryInfo As DirectoryInfoBase = _fileSystem.GetDirectoryInfoFromName(_directory)
      Dim files = directoryInfo.GetFiles("*.json", System.IO.SearchOption.TopDirectoryOnly).ToList

      If Not files.Any Then
        Dim newIndexFilePath = IO.Path.Combine(_directory, IndexFileHelper.GetNewIndexFileName)
        _fileSystem.CreateAndCloseFile(newIndexFilePath)
      End If

      _log.Log(Obdedex.LogWrapper.LogLevel.Debug, $"Initialized Journal index at {_directory}")
    Catch ex As Exception
      _log.Log(Obdedex.LogWrapper.LogLevel.Error, "Error while initializing journal index:", ex)

    End Try
    Return Task.CompletedTask
  End Function

  Private Function GetJournalContainer() As JournalContainerJsonSchema
    If _containerCache IsNot Nothing Then
      Return _containerCache
    End If
    _containerCache = LoadFromFile()
    Return _containerCache
  End Function

  Private Function LoadFromFile() As JournalContainerJsonSchema
    Dim filePath As String = IndexFileHelper.GetLastUpdatedIndexFilePath(_fileSystem, _directory)

    Dim jsonContent As String = _fileSystem.ReadAllTextFromFile(filePath)
    Dim jsonResult = JsonConvert.DeserializeObject(Of JournalContainerJsonSchema)(jsonContent)
    ' Empty JSON text, such as the file Init creates, deserializes to Nothing, so the first load
    ' yields a new empty container (and logs an error) instead of throwing.
    If jsonResult Is Nothing Then
      _log.Log(Obdedex.LogWrapper.LogLevel.Error, $"Could not load Journal index from file {filePath}")
      Return New JournalContainerJsonSchema()
    End If
    MigrateIndexFormat(jsonResult)
    Return jsonResult
  End Function

  ''' <summary>
  ''' Entries written without LastMeasurementAddedAt come back as DateTimeOffset.MinValue, so
  ''' UpdatedAt fills the gap.
  ''' </summary>
  Private Sub MigrateIndexFormat(ByRef result As JournalContainerJsonSchema)
    result.Sessions.ForEach(Sub(x)
                              If x.LastMeasurementAddedAt = DateTimeOffset.MinValue Then
                                x.LastMeasurementAddedAt = x.UpdatedAt
                              End If
                            End Sub)
  End Sub

  ''' <summary>
  ''' Only the first entry with a matching SessionId is removed; the new object is appended at the
  ''' end, so the list order follows the most recent update.
  ''' </summary>
  Private Function AddOrUpdate(index As JournalContainerJsonSchema, session As SessionMetaInfoJsonSchema) As JournalContainerJsonSchema
    Dim itemToRemove As SessionMetaInfoJsonSchema = index.Sessions.FirstOrDefault(Function(x) session.SessionId = x.SessionId)
    If itemToRemove IsNot Nothing Then
      index.Sessions.Remove(itemToRemove)
    End If
    index.Sessions.Add(session)
    Return index
  End Function

  Private Sub SaveToFile(index As JournalContainerJsonSchema)
    ' The target file is resolved again on each save, so after a SaveToNewFile the newer file is
    ' the one rewritten.
    Dim filePath As String = IndexFileHelper.GetLastUpdatedIndexFilePath(_fileSystem, _directory)
    ' The cache is set before the write, so it still holds the change when the write throws.
    _containerCache = index
    Dim jsonContent As String = JsonConvert.SerializeObject(index, Formatting.Indented)
    _fileSystem.WriteAllTextToFile(filePath, jsonContent)
  End Sub

  Private Sub SaveToNewFile(index As JournalContainerJsonSchema)
    _containerCache = index
    ' A fresh tick-based name outranks the existing files, so later loads and saves use this file.
    Dim filePath As String = IO.Path.Combine(_directory, IndexFileHelper.GetNewIndexFileName)
    Dim jsonContent As String = JsonConvert.SerializeObject(index, Formatting.Indented)
    _fileSystem.WriteAllTextToFile(filePath, jsonContent)
  End Sub

  Public Function GetItemAsync(key As Integer) As Task(Of SessionMetaInfoJsonSchema) Implements IRepository(Of SessionMetaInfoJsonSchema).GetItemAsync
    Throw New NotImplementedException
  End Function

  ''' <summary>
  ''' Root object of the index file: a JSON object holding a Sessions array.
  ''' </summary>
  Private Class JournalContainerJsonSchema
    Public Sessions As List(Of SessionMetaInfoJsonSchema) = New List(Of SessionMetaInfoJsonSchema)
  End Class

  ''' <summary>
  ''' The cached container is changed in place; if the fallback write to a new file also fails, that
  ''' exception propagates out of the returned task.
  ''' </summary>
  Public Async Function AddItemAsync(item As SessionMetaInfoJsonSchema) As Task Implements IRepository(Of SessionMetaInfoJsonSchema).AddItemAsync
    Dim journalContainer As JournalContainerJsonSchema = GetJournalContainer()
    journalContainer = AddOrUpdate(journalContainer, item)
    Try
      SaveToFile(journalContainer)
    Catch ex As Exception
      _log.Log(Obdedex.LogWrapper.LogLevel.Error, $"Error while saving item (id: {item.SessionId}) to Journal index", ex)
      SaveToNewFile(journalContainer)
    End Try
  End Function

  Public Async Function AddItemsAsync(items As IEnumerable(Of SessionMetaInfoJsonSchema)) As Task Implements IRepository(Of SessionMetaInfoJsonSchema).AddItemsAsync
    Dim journalContainer As JournalContainerJsonSchema = GetJournalContainer()
    For Each item In items
      journalContainer = AddOrUpdate(journalContainer, item)
    Next
    Try
      SaveToFile(journalContainer)
    Catch ex As Exception
      _log.Log(Obdedex.LogWrapper.LogLevel.Error, $"Error while saving {items.Count} items to Journal index", ex)
      SaveToNewFile(journalContainer)
    End Try
  End Function

  Public Async Function DeleteItemAsync(item As SessionMetaInfoJsonSchema) As Task Implements IRepository(Of SessionMetaInfoJsonSchema).DeleteItemAsync
    Dim journalContainer As JournalContainerJsonSchema = GetJournalContainer()
    ' Shallow copy: the session objects are shared, but removing them from the live list leaves
    ' this list intact.
    Dim memoryCacheBackup As JournalContainerJsonSchema = New JournalContainerJsonSchema With {
      .Sessions = journalContainer.Sessions.ToList
    }
    Try
      ' Every entry with the id is removed, duplicates included; SessionId is already a String.
      journalContainer.Sessions.RemoveAll(Function(x) x.SessionId = item.SessionId.ToString)
      SaveToFile(journalContainer)

    Catch ex As Exception
      ' Puts the pre-delete list back into the cache so the removed entry is visible again, then
      ' reports the failure to the caller as a JournalException.
      _containerCache = memoryCacheBackup
      _log.Log(Obdedex.LogWrapper.LogLevel.Error, $"Error while deleting item (id: {item.SessionId}) from Journal index.", ex)
      Throw New JournalException($"Error while deleting session (id: {item.SessionId}) from index.", ex)
    End Try
  End Function

  Public Async Function GetAllItemsAsync() As Task(Of IEnumerable(Of SessionMetaInfoJsonSchema)) Implements IRepository(Of SessionMetaInfoJsonSchema).GetAllItemsAsync
    Dim journalContainer As JournalContainerJsonSchema = GetJournalContainer()
    If journalContainer Is Nothing Then
      Return New List(Of SessionMetaInfoJsonSchema)
    End If
    ' Returns the live cached list, not a copy, so later adds and deletes show through to the
    ' caller.
    Return journalContainer.Sessions

  End Function


  Public Function DeleteAllAsync() As Task Implements IRepository(Of SessionMetaInfoJsonSchema).DeleteAllAsync
    Throw New NotImplementedException
  End Function

End Class

End Namespace
