Namespace Toast
''' <summary>
''' Marker class identifying an automatically closing Toast
''' </summary>
Public Class AutoHide
    Inherits ToastClosingMode
End Class

End Namespace
