''' <summary>
''' String-keyed object map that IParseReply produces and IdTupleDictionary.Convert copies.
''' </summary>
Public Class KeyValueDictionary
    Inherits System.Collections.Generic.Dictionary(Of String, Object)

End Class
