Namespace Toast
''' <summary>
''' Marker class identifying an automatically closing Toast
''' </summary>
Public Class AutoHide
    Inherits ToastClosingMode

    Public Sub New()
        MyBase.New(True)
    End Sub
End Class

End Namespace
