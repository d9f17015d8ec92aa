' Drives a draggable toast window whose buttons run commands on a ViewModel.Toast.ToastBase taken
' from its DataContext. The primary and secondary buttons record Yes or No in _dialogResult before
' running their commands. When the window closes, any result other than those two runs the cancel
' command instead. This includes closing through the cancel button, which sets nothing. When the
' window's visibility changes, keyboard focus moves to the primary button, or to the text box if
' it is shown.
Imports System.Windows
Imports System.Windows.Input

Public Class ToastDialog

    ''' <summary>
    ''' Starts at the enum's default of zero, which is neither Yes nor No, so closing without a
    ''' button press counts as a cancel.
    ''' </summary>
    Private _dialogResult As MsgBoxResult

    Private Sub OnToastIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)

        Me.PrimaryActionButton.Focus()

        ' The primary button gets focus first, so it keeps focus only when the text box is hidden.
        ' Selecting all lets typing replace the current text.
        If Me.UserInputTextBox.Visibility = Visibility.Visible Then
            Me.UserInputTextBox.Focus()
            Me.UserInputTextBox.SelectAll()
        End If

    End Sub

    Private Sub ToastDialog_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        If e.LeftButton = MouseButtonState.Pressed Then
            Me.DragMove()
        End If
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub ToastDialog_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        If Me._dialogResult <> MsgBoxResult.No AndAlso Me._dialogResult <> MsgBoxResult.Yes Then
            ' If the DataContext is not a ToastBase or has no cancel command, the null-conditional
            ' calls make closing do nothing.
            Dim toast As ViewModel.Toast.ToastBase = TryCast(Me.DataContext, ViewModel.Toast.ToastBase)
            toast?.CancelDialogActionCommand?.Execute(Nothing)
        End If

    End Sub

    Private Sub SecondaryActionButton_Click(sender As Object, e As RoutedEventArgs)
        Me._dialogResult = MsgBoxResult.No

        Dim toast As ViewModel.Toast.ToastBase = TryCast(Me.DataContext, ViewModel.Toast.ToastBase)

        toast?.SecondaryActionCommand?.Execute(Nothing)

    End Sub

    Private Sub PrimaryActionButton_Click(sender As Object, e As RoutedEventArgs)
        Me._dialogResult = MsgBoxResult.Yes

        Dim toast As ViewModel.Toast.ToastBase = TryCast(Me.DataContext, ViewModel.Toast.ToastBase)

        toast?.PrimaryActionCommand?.Execute(Nothing)

    End Sub
End Class
