' Announces changed Yukon settings, carrying the list of YukonSetting as Content by reference.
Imports System.Collections.Generic
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Astatine.Yukon

Namespace Messages
Public Class YukonSettingsChangedMessage : Inherits GenericMessage(Of List(Of YukonSetting))
    Public Sub New(value As List(Of YukonSetting))
        MyBase.New(value)
    End Sub
End Class
End Namespace
