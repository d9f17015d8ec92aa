Imports System.Windows.Controls
Imports System.Windows.Input
Imports Talbelia.AccuGold.UI.Controls

''' <summary>
''' Lets the user move the dialog by pressing the left button anywhere the MouseDown event reaches
''' the window.
''' </summary>
Public Class SettingsDialog
    Inherits TrackingMetroWindow

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs for every mouse button, so right or middle presses do nothing.
    ''' </summary>
    Private Sub SettingsDialog_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        ' DragMove throws unless the left button is held down.
        If e.LeftButton = MouseButtonState.Pressed Then
            Me.DragMove()
        End If
    End Sub

End Class
