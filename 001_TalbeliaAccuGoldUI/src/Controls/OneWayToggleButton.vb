' Defines a toggle button whose click raises Click and runs its command. Because it doesn't call
' the base OnClick, it never flips IsChecked itself, so the checked state comes only from code or
' bindings.
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

Namespace Controls
    Public Class OneWayToggleButton
        Inherits ToggleButton

        Protected Overrides Sub OnClick()
            Me.RaiseEvent(New RoutedEventArgs(ButtonBase.ClickEvent, Me))

            If Command IsNot Nothing AndAlso Command.CanExecute(CommandParameter) Then
                Command.Execute(CommandParameter)
            End If
        End Sub

        Protected Overrides Sub OnTouchDown(e As TouchEventArgs)
            ' Touch-down runs the command at once and marks the event handled so it goes no
            ' further.
            e.Handled = True
            If Command IsNot Nothing AndAlso Command.CanExecute(CommandParameter) Then
                Command.Execute(CommandParameter)
            End If
        End Sub
    End Class
End Namespace
