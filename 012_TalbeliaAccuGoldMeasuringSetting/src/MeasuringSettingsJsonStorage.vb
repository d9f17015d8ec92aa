Option Strict On
Option Explicit On
Option Infer Off

Imports System.IO.Abstractions
Imports Talbelia.AccuGold.MeasuringSettings.Persistence
Imports Talbelia.AccuGold.Journal.Persistence

Public Class MeasuringSettingsJsonStorage
    Implements IEntityRepository(Of MeasuringSettingsSet)

    Private ReadOnly _repository As IRepository(Of MeasuringSettingsJsonSchema)

    ''' <summary>
    ''' Initializes a new instance of the <see cref="MeasuringSettingsJsonStorage"/> class.
    ''' </summary>
    ''' <param name="repository">Repository that holds the stored settings.</param>
    Public Sub New(repository As IRepository(Of MeasuringSettingsJsonSchema))
        Me._repository = repository
    End Sub

    Public Sub New(fileSystem As IFileSystem,
                   settingsProfilesDirectoryPath As String)
        ' Stores profiles as JSON files under the given directory through the supplied file
        ' system.
        Me.New(New MeasuringSettingsJsonRepository(New FileSystemWrapper(fileSystem), settingsProfilesDirectoryPath))
    End Sub

    ''' <summary>
    ''' Guid.Parse throws FormatException when a stored Id is not a GUID string, so one malformed
    ''' entry fails the whole read.
    ''' </summary>
    Private Function Convert(x As MeasuringSettingsJsonSchema) As MeasuringSettingsSet
        Return New MeasuringSettingsSet With {
                .Id = Guid.Parse(x.Id),
                .Title = x.Title,
                .CreatedAt = x.CreatedAt,
                .UpdatedAt = x.UpdatedAt,
                .Settings = x.Settings
            }
    End Function

    Private Function Convert(x As MeasuringSettingsSet) As MeasuringSettingsJsonSchema
        Return New MeasuringSettingsJsonSchema With {
            .Id = x.Id.ToString,
            .Title = x.Title,
            .CreatedAt = x.CreatedAt,
            .UpdatedAt = x.UpdatedAt,
            .Settings = x.Settings
        }
    End Function

    ''' <summary>
    ''' Initializes this instance.
    ''' </summary>
    ''' <returns>Task to await</returns>
    Public Async Function Initialize() As Task Implements IEntityRepository(Of MeasuringSettingsSet).Initialize
        ' ConfigureAwait(False) lets the continuation run without the caller's synchronization
        ' context.
        Await Me._repository.Init().ConfigureAwait(False)
    End Function

    ''' <summary>
    ''' Adds new item to store or updates and existing one
    ''' </summary>
    ''' <param name="item">Measuring settings</param>
    ''' <returns>Task to await</returns>
    Public Async Function AddOrUpdateItem(item As MeasuringSettingsSet) As Task  Implements IEntityRepository(Of MeasuringSettingsSet).AddOrUpdateItem
        Await Me._repository.AddItemAsync(Me.Convert(item))
    End Function

    ''' <summary>
    ''' Adds or updates all items provided by the sequence
    ''' </summary>
    ''' <param name="items">Items to persist</param>
    ''' <returns>Task to await</returns>
    Public Async Function AddOrUpdateItems(items As IEnumerable(Of MeasuringSettingsSet)) As Task  Implements IEntityRepository(Of MeasuringSettingsSet).AddOrUpdateItems
        ' Items are converted lazily while the repository enumerates the sequence.
        Await Me._repository.AddItemsAsync(items.Select(Function(x) Me.Convert(x)))
    End Function

    ''' <summary>
    ''' Retrieves all parsed settings
    ''' </summary>
    ''' <returns>Settings contained in storage</returns>
    Public Async Function GetAll() As Task(Of IEnumerable(Of MeasuringSettingsSet)) Implements IEntityRepository(Of MeasuringSettingsSet).GetAll
        Dim entries As IEnumerable(Of MeasuringSettingsJsonSchema) = Await Me._repository.GetAllItemsAsync
        ' Select is lazy, so each entry is converted, and can throw, only when the caller
        ' enumerates the result.
        Return entries.Select(Function(x) Me.Convert(x))
    End Function

    ''' <summary>
    ''' Deletes the item.
    ''' </summary>
    ''' <param name="item">The item.</param>
    ''' <returns>Task to await</returns>
    Public Async Function Delete(item As MeasuringSettingsSet) As Task Implements IEntityRepository(Of MeasuringSettingsSet).Delete
        ' The repository receives the full JSON form of the item, not just its Id.
        Await Me._repository.DeleteItemAsync(Me.Convert(item))
    End Function

    Public Function DeleteAll() As Task Implements IEntityRepository(Of MeasuringSettingsSet).DeleteAll
        Throw New NotImplementedException()
    End Function

End Class
