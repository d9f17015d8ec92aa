' NotificationMessageAction with an empty notification and a parameterless callback; calling
' Execute on the message runs that callback.
Imports Obdedex.MeasurementFramework.Session
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Session

    Public Class ForceSaveCurrentJournalSessionSilentlyMessage
        Inherits NotificationMessageAction
        Public Sub New(callback As Action)
            MyBase.New(String.Empty, callback)
        End Sub
    End Class
End Namespace
