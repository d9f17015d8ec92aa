' Abstract base with no members, from which the Edit attribute classes below derive.
Namespace ViewModels

Public MustInherit Class EditAttributeBase

End Class

End Namespace
