' Drag-movable error window whose single button handler simply closes it.
Imports System.Windows
Imports Talbelia.AccuGold.UI.Controls

<CLSCompliant(False)>
Public Class InstallationErrorDialog
    Inherits TrackingMetroWindow

    Private Sub InstallationErrorDialog_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseDown
        If e.LeftButton = Input.MouseButtonState.Pressed Then
            Me.DragMove()
        End If
    End Sub

    ''' <summary>
    ''' Closes without passing any result to the data context; no Handles clause is attached here.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

End Class
