' Empty abstract base that adds a JSON branch under Serializable.
Namespace Persistence

Public MustInherit Class JsonSerializable
  Inherits Serializable

End Class

End Namespace
