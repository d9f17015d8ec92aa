' Code-behind for a control whose copy button puts the text box's selection on the clipboard, or
' its whole text when the selection is blank, logging failures.
Imports Talbelia.Devices.Yukon.Data
Imports Talbelia.Devices.Yukon.Enums

Imports Obdedex.LogWrapper
Imports System.Windows
Imports System.Windows.Controls

Public Class CommentsControl
    Private Shared ReadOnly Log As Logger = New Logger()

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub CopyButton_Click(sender As Object, e As RoutedEventArgs)
        Dim selectedText As String = CommentTextBox?.SelectedText
        If String.IsNullOrWhiteSpace(selectedText) Then
            selectedText = CommentTextBox?.Text
        End If
        ' Null or whitespace-only text copies nothing, so the clipboard keeps its old content.
        If Not String.IsNullOrWhiteSpace(selectedText) Then
            Try
                ' Clipboard access can throw when another process holds it, so errors are logged
                ' rather than crashing the UI.
                Clipboard.SetDataObject(selectedText)
            Catch ex As Exception
                Log.Error("Could not copy to clipboard.", ex)
            End Try
        End If
    End Sub
End Class
