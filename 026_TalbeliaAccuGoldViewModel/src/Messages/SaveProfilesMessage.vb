' Memberless plain class whose arrival requests saving the profiles.
Namespace Messages
Public Class SaveProfilesMessage

End Class
End Namespace
