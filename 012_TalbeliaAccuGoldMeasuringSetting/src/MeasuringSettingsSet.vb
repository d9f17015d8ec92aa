Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.AccuGold.Journal.Persistence

''' <summary>
''' Domain form of a settings set. Id is a Guid here, while the stored JSON form keeps it as a
''' string.
''' </summary>
Public Class MeasuringSettingsSet
    Implements IEntity

    ' Read/Write property
    Public Property Id As Guid Implements IEntity.Id

    ' Read/Write property
    Public Property Title As String

    ' Read/Write property
    Public Property CreatedAt As Date

    ' Read/Write property
    Public Property UpdatedAt As Date

    ' Read/Write property
    Public Property Settings As YukonDataDictionary

End Class
