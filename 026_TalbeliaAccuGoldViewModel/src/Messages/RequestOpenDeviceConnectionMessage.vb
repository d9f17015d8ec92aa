' Memberless plain class, not a MessageBase, requesting that the device connection open.
Namespace Messages
Public Class RequestOpenDeviceConnectionMessage

End Class
End Namespace
