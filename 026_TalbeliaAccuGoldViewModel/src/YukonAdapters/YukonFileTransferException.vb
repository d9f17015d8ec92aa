' Signals a failed Yukon file transfer, carrying only a message.
Namespace YukonAdapters
Public Class YukonFileTransferException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class
End Namespace
