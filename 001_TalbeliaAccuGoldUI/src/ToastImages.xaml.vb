''' <summary>
''' Code-behind classes for toast icons, each with no members of its own.
''' </summary>
Public Class ToastUserInputImage
End Class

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
