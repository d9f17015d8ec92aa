' Declares an empty MVVM Light message; sending this type is itself the whole signal.
Namespace Messages
Public Class CloseAppMenuMessage
    Inherits GalaSoft.MvvmLight.Messaging.MessageBase
End Class
End Namespace
