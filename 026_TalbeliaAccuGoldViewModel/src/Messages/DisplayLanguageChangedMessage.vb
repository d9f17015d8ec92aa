' Memberless plain class sent as notice that the display language changed.
Namespace Messages
Public Class DisplayLanguageChangedMessage

End Class
End Namespace
