' A MessageBase subclass that records its sender and carries the Tab value recipients act on.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
	Public Class TabNavigationMessage
		Inherits MessageBase

        Public Sub New(ByVal sender As Object, ByVal tab As Tab)
            MyBase.New(sender)
            Me.Tab = tab
        End Sub

        Public Property Tab As Tab
	End Class
End Namespace
