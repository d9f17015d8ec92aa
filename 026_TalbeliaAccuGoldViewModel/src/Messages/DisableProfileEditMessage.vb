' Plain class with no members and no MessageBase base; its type is the signal.
Namespace Messages
Public Class DisableProfileEditMessage

End Class
End Namespace
