Namespace Toast
''' <summary>
''' Marker class identifying a Toast that only closes when the user confirms the dialog 
''' </summary>
Public Class WithUserConfirmation
    Inherits ToastClosingMode
End Class

End Namespace
