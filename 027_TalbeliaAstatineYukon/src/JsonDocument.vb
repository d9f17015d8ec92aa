' Wraps a raw JSON string for the converter to parse. The converter reads the text through
' Content, which is visible only inside this assembly.
Imports Talbelia.Yukon.YukonProtocol.Commands.Json
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions

Public Class JsonDocument
  Private _Content As String
  Friend ReadOnly Property Content As String
    Get
      Return _Content
    End Get
  End Property

  Public Sub New(content As String)
    _Content = content
  End Sub
End Class
