' Closes the dialog from a button click and lets it be dragged with the left mouse button through
' two MouseDown handlers.
Imports System.Windows.Input
Imports Talbelia.AccuGold.UI.Controls
Imports System.Windows
Imports System.Windows.Controls

<CLSCompliant(False)>
Public Class UsageStatisticsDialog
    Private Sub UsageStatisticsDialog_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        If e.LeftButton = MouseButtonState.Pressed Then
            Me.DragMove()
        End If
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs with the handler above on every MouseDown; only here are exceptions from DragMove
    ''' caught and ignored.
    ''' </summary>
    Private Sub UsageStatisticsDialogWindowMouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        Try
            If e.ChangedButton = MouseButton.Left Then Me.DragMove()
        Catch ex As Exception
        End Try
    End Sub
End Class
