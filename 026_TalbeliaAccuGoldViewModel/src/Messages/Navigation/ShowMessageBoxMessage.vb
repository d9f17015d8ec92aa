' Plain class, not a MessageBase, that bundles message-box text, button style and title with an
' optional icon and an optional result callback. All of its properties stay writable after
' construction.
Imports System.Windows

Namespace Messages.Navigation
    Public Class ShowMessageBoxMessage

        Public Sub New(body As String, style As MessageBoxButton, title As String)
            Me.Body = body
            Me.Style = style
            Me.Title = title
        End Sub

        ''' <summary>
        ''' Runs the three-argument constructor first, then adds the callback; without this
        ''' overload, Callback stays Nothing.
        ''' </summary>
        Public Sub New(body As String, style As MessageBoxButton, title As String, callback As Action(Of MessageBoxResult))
            Me.New(body, style, title)
            Me.Callback = callback
        End Sub

        Public Property Callback As Action(Of MessageBoxResult)
        Public Property Body As String
        Public Property Style As MessageBoxButton
        Public Property Title As String
        ''' <summary>
        ''' No constructor sets Icon, so it keeps the MessageBoxImage default of None unless
        ''' assigned.
        ''' </summary>
        Public Property Icon As MessageBoxImage
    End Class
End Namespace
