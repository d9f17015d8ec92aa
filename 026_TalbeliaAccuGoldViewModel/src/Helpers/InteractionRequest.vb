' Raises an event carrying a message and a callback that hands the same message back; without a
' callback, a no-op one is used.
Imports GalaSoft.MvvmLight.Messaging

Namespace Helpers
Public Class InteractionRequest(Of T As MessageBase)

  Public Event Raised As EventHandler(Of InteractionRequestEventArgs)

  Public Sub Raise(ByVal context As T)
    Raise(context, Sub(ignored)
                   End Sub)
  End Sub

  Public Sub Raise(ByVal context As T, ByVal callback As Action(Of T))
    RaiseEvent Raised(Me, New InteractionRequestEventArgs(context, New Action(Sub() callback(context))))
  End Sub
End Class
End Namespace
