' Persistence contract for Serializable items. Unlike IEntityRepository, it fetches a single item
' by Integer key rather than by Guid.
Namespace Persistence
    Public Interface IRepository(Of T As Serializable)
        Function Init() As Task
        Function GetAllItemsAsync() As Task(Of IEnumerable(Of T))
        Function GetItemAsync(key As Integer) As Task(Of T)
        Function AddItemAsync(item As T) As Task
        Function AddItemsAsync(item As IEnumerable(Of T)) As Task
        Function DeleteItemAsync(item As T) As Task
        Function DeleteAllAsync() As Task
    End Interface
End Namespace
