' Announces changed pending sleep time data, carrying the YukonPendingSleepTimeData as Content.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Astatine.Yukon


Namespace Messages
Public Class YukonPendingSleepTimeDataChangedMessage : Inherits GenericMessage(Of YukonPendingSleepTimeData)
    Public Sub New(data As YukonPendingSleepTimeData)
        MyBase.New(data)
    End Sub
End Class
End Namespace
