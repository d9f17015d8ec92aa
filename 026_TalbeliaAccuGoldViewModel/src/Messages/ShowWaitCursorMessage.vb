' Requests the wait cursor; with the parameterless constructor MessageResourceKey stays Nothing.
Namespace Messages
Public Class ShowWaitCursorMessage
    Public ReadOnly Property MessageResourceKey As String

    Public Sub New()

    End Sub

    Public Sub New(messageResourceKey As String)
        Me.MessageResourceKey = messageResourceKey
    End Sub

End Class
End Namespace
