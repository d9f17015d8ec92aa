' Scrolls the attached DataGrid so that the column whose tagged identifier triple equals the
' message header's triple becomes visible, and does nothing when no column matches.
Imports System.Windows.Controls
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session

Namespace Actions.DataGridActions
Public Class ScrollColumnIntoViewAction

    Inherits DataGridTriggerActionBase(Of ScrollColumnIntoViewMessage)

    Protected Overrides Sub ExecuteAction()
        If Target Is Nothing Then Return
        Dim columnHeader = Me.FindColumnHeader(Me.Target, Me.Message.Content)
        ' A Nothing item scrolls only to the column, leaving the row position as it is.
        If columnHeader IsNot Nothing Then Me.Target.ScrollIntoView(Nothing, columnHeader)
    End Sub

    Private Function FindColumnHeader(dataGrid As DataGrid, columnHeader As ListViewColumnHeader) As DataGridColumn
        Dim q = From c In dataGrid.Columns
                Where Me.GetIdentifierTriple(c).Equals(columnHeader.Triple)
        ' Returns the first matching column, or Nothing if there is none.
        Return q.FirstOrDefault()
    End Function
End Class
End Namespace
