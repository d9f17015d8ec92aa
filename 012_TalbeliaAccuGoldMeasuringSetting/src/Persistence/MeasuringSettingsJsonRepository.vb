' Keeps every measuring settings set in one JSON index file in a configured directory, reached
' only through the injected file-system wrapper. Each change reads the whole file into a
' container, edits its list in memory and writes the whole file back. YukonDataJsonConverter turns
' each Settings dictionary to and from JSON in both directions. Init creates the directory and an
' empty index file, and LoadFromFile calls it whenever the file is missing, so callers need not
' call Init first. Deleting and adding wrap failures in MeasuringSettingsException, while reading
' all items turns any failure into an empty list.
Imports Talbelia.AccuGold.Journal.Persistence
Imports Talbelia.AccuGold.MeasuringSettings.Exceptions
Imports Newtonsoft.Json
Imports Obdedex.LogWrapper
Imports System.IO
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace Persistence

Public Class MeasuringSettingsJsonRepository
    Implements IRepository(Of MeasuringSettingsJsonSchema)

    ''' <summary>
    ''' Init, LoadFromFile and SaveToFile each join this name with _directory, so all of them act on
    ''' the same single file.
    ''' </summary>
    Private Const _indexFileName As String = "MeasuringSettingsIndex.json"
    Private ReadOnly _fileSystem As IFileSystemWrapper
    Private ReadOnly _directory As String
    Private Shared ReadOnly _log As New Logger

    Public Sub New(fileSystem As IFileSystemWrapper, directory As String)
        _fileSystem = fileSystem
        _directory = directory
    End Sub

    ''' <summary>
    ''' Root object of the index file: the JSON holds one MeasuringSettings array, and the
    ''' initializer gives a new container an empty list rather than Nothing.
    ''' </summary>
    Private Class MeasuringSettingsSetContainerJsonSchema
        Public MeasuringSettings As New List(Of MeasuringSettingsJsonSchema)
    End Class

    ''' <summary>
    ''' Runs synchronously and returns an already completed task; any exception is logged and
    ''' swallowed, so a caller cannot tell from the result whether the file exists.
    ''' </summary>
    Public Function Init() As Task Implements IRepository(Of MeasuringSettingsJsonSchema).Init
        Try
            _fileSystem.CreateDirectory(_directory)

            ' The search covers only the top directory. The new file is empty, and LoadFromFile
            ' later deserializes that empty text to Nothing and handles it.
            If _fileSystem.GetDirectoryInfoFromName(_directory).GetFiles(_indexFileName, SearchOption.TopDirectoryOnly).Any = False Then
                Dim indexPath = Path.Combine(_directory, _indexFileName)
                _fileSystem.CreateAndCloseFile(indexPath)
            End If

            _log.Log(LogLevel.Debug, $"Initialized MeasuringSettings index at {_directory}")
        Catch e As Exception
            _log.Log(LogLevel.Error, "Error while initializing MeasuringSettings index:", e)
        End Try

        Return Task.CompletedTask
    End Function

    Public Function AddItemsAsync(item As IEnumerable(Of MeasuringSettingsJsonSchema)) As Task Implements IRepository(Of MeasuringSettingsJsonSchema).AddItemsAsync
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Deserializes with YukonDataJsonConverter so each entry's Settings comes back as a
    ''' YukonDataDictionary; a read or parse error is logged here and then rethrown to the caller.
    ''' </summary>
    Private Function LoadFromFile() As MeasuringSettingsSetContainerJsonSchema
        Dim indexPath = Path.Combine(_directory, _indexFileName)
        ' Init never throws. If the file is still missing, the read below fails and the error is
        ' thrown.
        If Not _fileSystem.FileExists(indexPath) Then Init()

        Dim index As MeasuringSettingsSetContainerJsonSchema = Nothing

        Try
            Dim content = _fileSystem.ReadAllTextFromFile(indexPath)
            index = JsonConvert.DeserializeObject(Of MeasuringSettingsSetContainerJsonSchema)(content, New YukonDataJsonConverter)
        Catch e As Exception
            _log.Log(LogLevel.Error, $"Error while loading MeasuringSettings index from file {indexPath}", e)
            ' Rethrowing keeps the original exception and stack trace; the public methods decide
            ' whether to wrap it or to swallow it.
            Throw
        End Try

        ' An empty file yields an empty container, so callers never get Nothing. An unreadable or
        ' unparsable file throws, so no save replaces what the file held.
        If index Is Nothing Then
            _log.Log(LogLevel.Error, $"Could not load MeasuringSettings index from file {indexPath}")
            Return New MeasuringSettingsSetContainerJsonSchema
        Else
            Return index
        End If
    End Function

    ''' <summary>
    ''' Matches on the exact Id string and replaces only the first match. The stored CreatedAt is
    ''' copied onto the incoming item, so if "a" is stored with CreatedAt X and arrives with Y, "a"
    ''' is saved with X. The replacement is appended, so an updated set moves to the end of the
    ''' list.
    ''' </summary>
    Private Function AddOrUpdate(index As MeasuringSettingsSetContainerJsonSchema, measuringSettings As MeasuringSettingsJsonSchema) As MeasuringSettingsSetContainerJsonSchema
        Dim current = index.MeasuringSettings.FirstOrDefault(Function(x) measuringSettings.Id = x.Id)
        If current IsNot Nothing Then
            _log.Log(LogLevel.Debug, $"Update MeasuringSettingsSet (""{measuringSettings.Title}"", id: {measuringSettings.Id})")
            measuringSettings.CreatedAt = current.CreatedAt
            index.MeasuringSettings.Remove(current)
        Else
            _log.Log(LogLevel.Debug, $"Add MeasuringSettingsSet (""{measuringSettings.Title}"", id: {measuringSettings.Id})")
        End If

        index.MeasuringSettings.Add(measuringSettings)

        Return index
    End Function

    ''' <summary>
    ''' Overwrites the whole file with indented JSON and handles no errors itself; AddItemAsync and
    ''' DeleteItemAsync catch them.
    ''' </summary>
    Private Sub SaveToFile(index As MeasuringSettingsSetContainerJsonSchema)
        Dim indexPath = Path.Combine(_directory, _indexFileName)
        Dim content = JsonConvert.SerializeObject(index, Formatting.Indented, New YukonDataJsonConverter)
        _fileSystem.WriteAllTextToFile(indexPath, content)
    End Sub

    ''' <summary>
    ''' Contains no Await, so it finishes before the task is returned. An Id that is not present
    ''' still rewrites the file unchanged. A Nothing Id makes ToString throw, which is reported as
    ''' MeasuringSettingsException.
    ''' </summary>
    Public Async Function DeleteItemAsync(item As MeasuringSettingsJsonSchema) As Task Implements IRepository(Of MeasuringSettingsJsonSchema).DeleteItemAsync
        Try
            Dim index = LoadFromFile()
            index.MeasuringSettings.RemoveAll(Function(x) x.Id = item.Id.ToString())
            SaveToFile(index)
        Catch ex As Exception
            _log.Log(LogLevel.Error, $"Error while deleting MeasuringSettingsSet (id: {item.Id}) from MeasuringSettings index.", ex)
            Throw New MeasuringSettingsException($"Error while deleting MeasuringSettingsSet (id: {item.Id}) from MeasuringSettings index.", ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the loaded container's own list. A missing, unreadable or corrupt file gives an
    ''' empty list instead of an error; LoadFromFile has already logged the cause.
    ''' </summary>
    Public Async Function GetAllItemsAsync() As Task(Of IEnumerable(Of MeasuringSettingsJsonSchema)) Implements IRepository(Of MeasuringSettingsJsonSchema).GetAllItemsAsync
        Try
            Return LoadFromFile().MeasuringSettings
        Catch
            Return New List(Of MeasuringSettingsJsonSchema)
        End Try
    End Function

    ''' <summary>
    ''' Works as an upsert keyed on item.Id, so the caller must set Id. Saving the same Id twice
    ''' keeps a single entry.
    ''' </summary>
    Public Async Function AddItemAsync(item As MeasuringSettingsJsonSchema) As Task Implements IRepository(Of MeasuringSettingsJsonSchema).AddItemAsync
        ' Load and save problems are wrapped in a settings error, so a failed load never leads to
        ' a save.
        Try
            Dim index = LoadFromFile()
            index = AddOrUpdate(index, item)
            SaveToFile(index)
        Catch ex As Exception
            _log.Log(LogLevel.Error, $"Error while saving MeasuringSettingsSet (id: {item.Id}) to MeasuringSettings index", ex)
            Throw New MeasuringSettingsException($"Error while saving MeasuringSettingsSet (id: {item.Id}) to MeasuringSettings index.", ex)
        End Try
    End Function

    Public Function GetItemAsync(key As Integer) As Task(Of MeasuringSettingsJsonSchema) Implements IRepository(Of MeasuringSettingsJsonSchema).GetItemAsync
        Throw New NotImplementedException()
    End Function

    Public Function DeleteAllAsync() As Task Implements IRepository(Of MeasuringSettingsJsonSchema).DeleteAllAsync
        Throw New NotImplementedException()
    End Function

End Class

End Namespace
