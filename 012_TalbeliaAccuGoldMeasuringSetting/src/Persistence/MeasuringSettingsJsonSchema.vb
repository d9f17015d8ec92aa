Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.AccuGold.Journal.Persistence

Namespace Persistence

''' <summary>
''' Stored form of a settings set. Id is a string and is compared as a string when updating or
''' deleting.
''' </summary>
Public Class MeasuringSettingsJsonSchema
    Inherits JsonSerializable

    ' Read/Write property
    Public Property Id As String

    ' Read/Write property
    Public Property Title As String

    ' Read/Write property
    Public Property CreatedAt As Date

    ' Read/Write property
    Public Property UpdatedAt As Date

    ' Read/Write property
    Public Property Settings As YukonDataDictionary

End Class

End Namespace
