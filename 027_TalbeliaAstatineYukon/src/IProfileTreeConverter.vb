' Builds a profile tree from either JSON text or a data dictionary.
Imports Talbelia.Yukon.YukonClient.Contracts

Public Interface IProfileTreeConverter
    Function Convert(json As String) As ProfileTree
    Function Convert(data As YukonDataDictionary) As ProfileTree
End Interface
