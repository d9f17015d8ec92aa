' Lets the user move the dialog by pressing the left mouse button anywhere on it and dragging.
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Talbelia.AccuGold.UI.Controls

Public Class ConnectionManagementDialog

    Private Sub ConnectionManagementDialog_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        If e.LeftButton = MouseButtonState.Pressed Then
            Me.DragMove()
        End If
    End Sub

End Class
