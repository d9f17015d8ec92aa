Namespace Toast
''' <summary>
''' Marker class identifying a Toast that must be closed by some other means
''' </summary>
Public Class NoAutoHide
    Inherits ToastClosingMode

    Public Sub New()
        MyBase.New(False)
    End Sub
End Class

End Namespace
