Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions

Namespace Json

    ''' <summary>
    ''' Reads the JSON body of a device reply into a KeyValueDictionary (objects nest as
    ''' KeyValueDictionary, arrays become Object()) and writes request bodies as JSON.
    ''' </summary>
    Public Class JsonParser
        Implements IParseReply

        ''' <summary>
        ''' The body runs from the first "{" to the last "}" of the reply; a reply without one
        ''' gives an empty dictionary. Text that is not JSON throws JsonParseException.
        ''' </summary>
        Public Function GetResults(reply As String) As KeyValueDictionary Implements IParseReply.GetResults
            Dim result As New KeyValueDictionary
            Dim start = If(reply Is Nothing, -1, reply.IndexOf("{"c))
            If start < 0 Then Return result
            Dim [end] = reply.LastIndexOf("}"c)
            Try
                Dim document = JObject.Parse(reply.Substring(start, Math.Max([end] - start + 1, 0)))
                Return DirectCast(ConvertToken(document), KeyValueDictionary)
            Catch ex As JsonException
                Throw New JsonParseException("Could not parse reply: " & reply, ex)
            End Try
        End Function

        Public Function BuildDocument(elements As KeyValueDictionary) As String Implements IParseReply.BuildDocument
            Return JsonConvert.SerializeObject(elements)
        End Function

        Private Shared Function ConvertToken(token As JToken) As Object
            Select Case token.Type
                Case JTokenType.Object
                    Dim dictionary As New KeyValueDictionary
                    For Each item As JProperty In DirectCast(token, JObject).Properties()
                        dictionary(item.Name) = ConvertToken(item.Value)
                    Next
                    Return dictionary
                Case JTokenType.Array
                    Return DirectCast(token, JArray).Select(Function(x) ConvertToken(x)).ToArray()
                Case JTokenType.Null, JTokenType.Undefined
                    Return Nothing
                Case Else
                    Return DirectCast(token, JValue).Value
            End Select
        End Function

    End Class

End Namespace
