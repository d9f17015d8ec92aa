' Carries the message and the already bound callback that InteractionRequest passes to handlers of
' its Raised event.
Imports GalaSoft.MvvmLight.Messaging

Namespace Helpers
Public Class InteractionRequestEventArgs
  Inherits EventArgs

  Public Property Context As MessageBase

  Public Property Callback As Action

  Public Sub New(ByVal context As MessageBase, ByVal callback As Action)
    Me.Context = context
    Me.Callback = callback
  End Sub
End Class
End Namespace
