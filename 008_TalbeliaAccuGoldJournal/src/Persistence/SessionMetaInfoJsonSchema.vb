' Session meta-information kept as one entry of the journal index. On load, LastMeasurementAddedAt
' is replaced by UpdatedAt when it is MinValue.
Namespace Persistence

Public Class SessionMetaInfoJsonSchema
  Inherits JsonSerializable

  Public Property SessionId() As String

  Public Property Title() As String

  Public Property CreatedAt() As DateTimeOffset

  Public Property UpdatedAt() As DateTimeOffset

  Public Property LastMeasurementAddedAt() As DateTimeOffset

  Public Property MeasurementCount() As Integer

  Public Property Sensors() As IEnumerable(Of String)


  Public Property Source() As String

  Public Property Filename() As String

End Class

End Namespace
