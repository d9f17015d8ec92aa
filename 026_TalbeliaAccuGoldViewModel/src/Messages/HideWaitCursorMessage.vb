' Memberless plain class whose arrival signals hiding the wait cursor.
Namespace Messages
Public Class HideWaitCursorMessage
End Class
End Namespace
