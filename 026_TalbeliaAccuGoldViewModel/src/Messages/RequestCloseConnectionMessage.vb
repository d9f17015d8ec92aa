' A plain marker class with no members, recognised only by its type.
Namespace Messages
    Public Class RequestCloseConnectionMessage
    End Class
End Namespace
