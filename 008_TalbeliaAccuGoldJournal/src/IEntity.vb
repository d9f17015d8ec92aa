''' <summary>
''' Gives an entity a read-only Guid identity, required of IEntityRepository item types.
''' </summary>
Public Interface IEntity
    ReadOnly Property Id as Guid
End Interface
