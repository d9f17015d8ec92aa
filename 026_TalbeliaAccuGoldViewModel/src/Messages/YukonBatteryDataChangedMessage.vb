' Announces changed Yukon battery data, carrying the YukonBatteryData as Content.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Astatine.Yukon

Namespace Messages
Public Class YukonBatteryDataChangedMessage : Inherits GenericMessage(Of YukonBatteryData)
    Public Sub New(data As YukonBatteryData)
        MyBase.New(data)
    End Sub
End Class
End Namespace
