' Requests choosing a measurement profile file; SuccessCallback, fixed at construction, is invoked
' by a recipient with the selected file's path.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class SelectMeasurementProfileFileMessage : Inherits MessageBase

    Private ReadOnly _successCallback As Action(Of String)

    Public ReadOnly Property SuccessCallback As Action(Of String)
        Get
            Return _successCallback
        End Get
    End Property

    Public Sub New(successCallback As Action(Of String))
        _successCallback = successCallback
    End Sub
End Class
End Namespace
