' A plain marker class, not derived from MessageBase, recognised only by its type.
Namespace Messages
    Public Class HideToastMessage

    End Class
End Namespace
