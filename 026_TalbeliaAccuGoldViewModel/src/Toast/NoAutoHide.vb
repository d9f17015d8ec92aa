Namespace Toast
''' <summary>
''' Marker class identifying a Toast that must be closed by some other means
''' </summary>
Public Class NoAutoHide
    Inherits ToastClosingMode
End Class

End Namespace
