' Header whose title is always the fixed text "Session".
Namespace Header
    Public Class SessionHeader
        Inherits HeaderBase
        Public Sub New()
            MyBase.New("Session")
        End Sub
    End Class
End Namespace
