' Lets the progress dialog be moved by pressing the left mouse button anywhere on it and dragging.
Imports Talbelia.AccuGold.UI.Controls
Imports System.Windows.Input

Public Class WaveDownloadProgressDialog

    Private Sub WaveDownloadProgressDialog_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        If e.LeftButton = MouseButtonState.Pressed Then
            Me.DragMove()
        End If
    End Sub
End Class
