' A MessageBase subclass that records its sender and a Boolean telling recipients whether the wait
' cursor should be shown.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
	Public Class WaitCursorMessage
		Inherits MessageBase

        Public Sub New(ByVal sender As Object, ByVal showWaitCursor As Boolean)
            MyBase.New(sender)
            Me.ShowWaitCursor = showWaitCursor
        End Sub

        Public Property ShowWaitCursor As Boolean
	End Class
End Namespace
