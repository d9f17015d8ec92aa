' Lets the user move the window by holding the left mouse button anywhere on it and dragging.
Imports System.Windows
Imports Talbelia.AccuGold.UI.Controls

Partial Public Class JournalDialog
    Inherits TrackingMetroWindow

    Private Sub JournalDialog_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseDown
        If e.LeftButton = Input.MouseButtonState.Pressed Then
            Me.DragMove()
        End If
    End Sub

End Class
