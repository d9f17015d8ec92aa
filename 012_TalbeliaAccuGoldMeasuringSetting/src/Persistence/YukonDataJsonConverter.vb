' Lets Newtonsoft write a YukonDataDictionary as a nested JSON object and read it back. Writing
' converts the dictionary with KeyValueDictionaryConverter and then JObject. Reading takes the
' object's text and rebuilds the dictionary through JsonParser, IdTupleDictionary and
' YukonDataDictionary.Convert. The public helpers also work directly on strings.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Commands
Imports Talbelia.Yukon.YukonProtocol.Commands.Json
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace Persistence

Public Class YukonDataJsonConverter
    Inherits JsonConverter(Of YukonDataDictionary)

    Public Overrides Sub WriteJson(writer As JsonWriter, value As YukonDataDictionary, serializer As JsonSerializer)
        Dim json = ConvertToJson(value)
        ' The already-formatted text is inserted as it stands, so the writer does not re-indent or
        ' re-encode it.
        writer.WriteRawValue(json)
    End Sub

    Public Overloads Function ConvertToJson(settings As YukonDataDictionary) As String
        Return JObject.FromObject(KeyValueDictionaryConverter.Convert(settings)).ToString(Formatting.Indented)
    End Function

    Public Overrides Function ReadJson(reader As JsonReader, objectType As Type, existingValue As YukonDataDictionary, hasExistingValue As Boolean, serializer As JsonSerializer) As YukonDataDictionary
        Dim obj = serializer.Deserialize(Of JObject)(reader)
        ' A JSON null for Settings gives Nothing, not an empty dictionary.
        If obj Is Nothing Then Return Nothing
        ' The object is turned back into text because ConvertFromJson parses a string.
        Dim json = obj.ToString()
        Return ConvertFromJson(json)
    End Function

    Public Overloads Function ConvertFromJson(json As String) As YukonDataDictionary
        Return YukonDataDictionary.Convert(IdTupleDictionary.Convert(New JsonParser().GetResults(json)))
    End Function

End Class

End Namespace
