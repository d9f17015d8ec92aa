' Turns a JsonDocument into a YukonDataDictionary by parsing its text into a KeyValueDictionary
' and then converting that through IdTupleDictionary. A parse failure surfaces as a
' JsonConversionException that wraps the original JsonParseException.
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Commands.Json
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions

Public Class JsonDocumentToYukonDataConverter
  ''' <summary>
  ''' The private constructor prevents instances, so the class is used only through its shared
  ''' Convert.
  ''' </summary>
  Private Sub New()
  End Sub

  Public Shared Function Convert(jsonDocument As JsonDocument) As YukonDataDictionary
    Return YukonDataDictionary.Convert(IdTupleDictionary.Convert(ParseJsonContent(jsonDocument.Content)))
  End Function

  Private Shared Function ParseJsonContent(content As String) As KeyValueDictionary
    Dim jsonParser As IParseReply = New JsonParser()

    Try
      Return jsonParser.GetResults(content)
    Catch ex As JsonParseException
      Throw New JsonConversionException("JSON document is invalid!", ex)
    End Try
  End Function
End Class
