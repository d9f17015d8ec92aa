''' <summary>
''' An asynchronous store for IEntity items that adds or updates them singly or in bulk, returns
''' them all, and deletes them.
''' </summary>
Public Interface IEntityRepository(Of T As IEntity)
    Function Initialize() As Task
    Function AddOrUpdateItem(item As T) As Task
    Function AddOrUpdateItems(items As IEnumerable(Of T)) As Task
    Function GetAll() As Task(Of IEnumerable(Of T))
    Function DeleteAll() as Task
    Function Delete(item as T) as Task
End Interface
