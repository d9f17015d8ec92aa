' Empty abstract root type shared by the JSON and SQLite bases.
Namespace Persistence

Public MustInherit Class Serializable


End Class

End Namespace
