' Memberless plain class, not a MessageBase, requesting that the device connection close.
Namespace Messages
Public Class RequestCloseDeviceConnectionMessage

End Class
End Namespace
