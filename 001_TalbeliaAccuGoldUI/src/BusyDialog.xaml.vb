' Code-behind for a borderless busy window that lets the user drag it by holding the left mouse
' button.
Imports System.Windows.Input

Public Class BusyDialog

    Private Sub BusyDialog_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown

        If e.LeftButton = MouseButtonState.Pressed Then
            Me.DragMove()
        End If

    End Sub

End Class
