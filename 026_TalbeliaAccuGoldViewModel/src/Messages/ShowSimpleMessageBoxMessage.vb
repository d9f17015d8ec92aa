' Holds a message and a title; the parameterless constructor leaves both Nothing so the properties
' can set them later.
Namespace Messages
    Public Class ShowSimpleMessageBoxMessage

        Public Sub New(ByVal message As String, ByVal title As String)
            Me.Message = message
            Me.Title = title
        End Sub

        Public Sub New()
        End Sub

        Public Property Message As String
        Public Property Title As String
    End Class
End Namespace
