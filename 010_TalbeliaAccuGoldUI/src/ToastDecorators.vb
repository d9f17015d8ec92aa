''' <summary>
''' Empty classes, one per toast kind, each declaring no members.
''' </summary>
Public Class ToastFailImage


End Class
Public Class ToastHelpImage


End Class
Public Class ToastInfoImage


End Class
Public Class ToastSuccessImage


End Class
Public Class ToastWarningImage


End Class
