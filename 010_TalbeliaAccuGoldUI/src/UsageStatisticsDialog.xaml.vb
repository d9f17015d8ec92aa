' A small statistics window that closes from its button and can be dragged anywhere by holding the
' left mouse button.
Imports System.Windows
Imports System.Windows.Input

Imports Obdedex.BuildingBlocks.Tracking

Imports Talbelia.AccuGold.UI.Controls

<CLSCompliant(False)>
Partial Public Class UsageStatisticsDialog
    Inherits TrackingMetroWindow

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub UsageStatisticsDialogWindowMouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        ' DragMove throws when the left button is not down, and any such exception is swallowed so
        ' a failed drag is simply ignored.
        Try
            If e.ChangedButton = MouseButton.Left Then
                Me.DragMove()
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
