' Empty plain class with no base type; it is a pure type signal.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class CloseMenuMessage

    End Class
End Namespace
