' Requests a full resolution wave download, passing the YukonRawId integer as Content.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class RequestFullResolutionWaveDownloadMessage : Inherits GenericMessage(Of Integer)
    Public Sub New(yukonRawId As Integer)
        MyBase.New(yukonRawId)
    End Sub
End Class
End Namespace
