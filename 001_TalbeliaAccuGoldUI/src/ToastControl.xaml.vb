''' <summary>
''' Empty class body; the control adds no code-behind logic here.
''' </summary>
Public Class ToastControl

End Class
