' A message whose callback receives a spreadsheet-export SettingsBase value from whichever
' recipient handles it; its notification text is always empty.
Imports System.Windows
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Settings

Namespace Messages
    Public Class ShowExportSessionToExcelDialogMessage
        Inherits NotificationMessageAction(Of SettingsBase)

        Public Sub New(ByVal sender As Object, ByVal callback As Action(Of SettingsBase))
            MyBase.New([String].Empty, callback)
        End Sub
    End Class
End Namespace
