' Announces a changed YukonTriggerMode; the constructor parameter named triggerModel becomes the
' Content.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Astatine.Yukon

Namespace Messages
Public Class YukonTriggerModeChangedMessage : Inherits GenericMessage(Of YukonTriggerMode)
    Public Sub New(triggerModel As YukonTriggerMode)
        MyBase.New(triggerModel)
    End Sub
End Class
End Namespace
