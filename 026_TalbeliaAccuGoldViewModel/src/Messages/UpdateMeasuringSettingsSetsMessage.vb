' Carries a list of MeasuringSettingsItem as Content to update the measuring settings sets; the
' list is passed by reference.
Imports System.Collections.Generic
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.ViewModels

Namespace Messages
Public Class UpdateMeasuringSettingsSetsMessage : Inherits GenericMessage(Of List(Of MeasuringSettingsItem))

    Public Sub New(content As List(Of MeasuringSettingsItem))
        MyBase.New(content)
    End Sub

End Class
End Namespace
