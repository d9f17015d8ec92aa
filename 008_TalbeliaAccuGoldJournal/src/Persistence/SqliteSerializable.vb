' Abstract base adding an integer Key that defaults to -1.
Namespace Persistence

Public MustInherit Class SqliteSerializable
  Inherits Serializable

  Public Property Key() As Integer = -1


End Class

End Namespace
