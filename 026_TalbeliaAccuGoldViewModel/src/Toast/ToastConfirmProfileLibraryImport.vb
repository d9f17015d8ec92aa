' Info toast for confirming a profile library import; title, text and closing mode go unchanged to
' ToastInfo.
Namespace Toast
Public Class ToastConfirmProfileLibraryImport
    Inherits ToastInfo

    Public Sub New(title As String, text As String, closingMode As ToastClosingMode)
        MyBase.New(title, text, closingMode)
    End Sub

End Class
End Namespace
