' Memberless plain class announcing that the selected profile changed.
Namespace Messages
Public Class SelectedProfileChangedMessage
End Class
End Namespace
