' A dialog window the user can reposition by pressing the left mouse button anywhere on it and
' dragging.
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Talbelia.AccuGold.UI.Controls

Public Class MeasuringSettingsDialog
    Inherits TrackingMetroWindow

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub MeasuringSettingsDialog_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        ' MouseDown fires for every button, but DragMove needs the left button held, so other
        ' buttons are ignored.
        If e.LeftButton = MouseButtonState.Pressed Then
            Me.DragMove()
        End If
    End Sub

End Class
