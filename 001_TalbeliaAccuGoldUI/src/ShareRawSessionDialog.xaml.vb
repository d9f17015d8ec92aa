' Lets the user reposition the share dialog by dragging it with the left mouse button pressed.
Imports Talbelia.AccuGold.UI.Controls
Imports System.Windows.Input

Public Class ShareRawSessionDialog

    Private Sub ShareRawSessionDialog_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        If e.LeftButton = MouseButtonState.Pressed Then
            Me.DragMove()
        End If
    End Sub
End Class
