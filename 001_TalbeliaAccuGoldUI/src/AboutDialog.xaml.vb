' Lets the user drag the window anywhere on its surface with the left mouse button held down.
Imports System.Windows
Imports Talbelia.AccuGold.UI.Controls

Partial Public Class AboutDialog
    Inherits TrackingMetroWindow

    Private Sub AboutDialog_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseDown
        If e.LeftButton = Input.MouseButtonState.Pressed Then
            Me.DragMove()
        End If
    End Sub

End Class
