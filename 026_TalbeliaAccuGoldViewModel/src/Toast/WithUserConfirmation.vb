Namespace Toast
''' <summary>
''' Marker class identifying a Toast that only closes when the user confirms the dialog 
''' </summary>
Public Class WithUserConfirmation
    Inherits ToastClosingMode

    Public Sub New()
        MyBase.New(False)
    End Sub
End Class

End Namespace
