' Drag-movable three-button prompt: each button passes its MsgBoxResult to the data context's
' Execute, then closes the window.
Imports System.Windows
Imports Talbelia.AccuGold.UI.Controls

Public Class AutoUpdateAvailableDialog
    Inherits TrackingMetroWindow

    Private Sub AutoUpdateAvailableDialog_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseDown
        If e.LeftButton = Input.MouseButtonState.Pressed Then
            Me.DragMove()
        End If
    End Sub

    Private Sub YesButton_Click(sender As Object, e As RoutedEventArgs) Handles YesButton.Click
        ' Late-bound on the data context, so a context without a matching Execute fails at run
        ' time; it runs before Close.
        DataContext.Execute(MsgBoxResult.Yes)
        Me.Close()
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        DataContext.Execute(MsgBoxResult.Cancel)
        Me.Close()
    End Sub

    Private Sub NoButton_Click(sender As Object, e As RoutedEventArgs) Handles NoButton.Click
        DataContext.Execute(MsgBoxResult.No)
        Me.Close()
    End Sub

End Class
