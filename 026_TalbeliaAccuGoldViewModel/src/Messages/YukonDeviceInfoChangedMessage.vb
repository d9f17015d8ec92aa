' Announces changed Yukon device information, carrying YukonDeviceInfos as the message Content.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Astatine.Yukon

Namespace Messages
Public Class YukonDeviceInfoChangedMessage : Inherits GenericMessage(Of YukonDeviceInfos)
    Public Sub New(info As YukonDeviceInfos)
        MyBase.New(info)
    End Sub
End Class
End Namespace
