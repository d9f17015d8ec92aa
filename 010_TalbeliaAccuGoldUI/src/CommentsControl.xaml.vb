Imports System.Windows
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper

Public Class CommentsControl

    Private Shared ReadOnly Log As New Logger()

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Copies the selection, or the whole text when the selection is blank; if both are blank, the
    ''' clipboard is left untouched.
    ''' </summary>
    Private Sub CopyButton_Click(sender As Object, e As RoutedEventArgs)
        Dim copyTxt = CommentTextBox?.SelectedText
        If String.IsNullOrWhiteSpace(copyTxt) Then
            copyTxt = CommentTextBox?.Text
        End If

        If Not String.IsNullOrWhiteSpace(copyTxt) Then
            ' Clipboard access can throw while another process holds it; the failure is only
            ' logged, so the click never raises.
            Try
                Clipboard.SetDataObject(copyTxt)
            Catch ex As Exception
                Log.Error("Could not copy to clipboard.", ex)
            End Try
        End If

    End Sub
End Class
