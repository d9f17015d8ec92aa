' A plain data message that holds a body, a MsgBoxStyle and a title for a message box, plus an
' optional callback for the MsgBoxResult.
Imports System.Windows

Namespace Messages
	Public Class ShowMessageboxMessage

        Public Sub New(ByVal body As String, ByVal style As MsgBoxStyle, ByVal title As String)
            Me.Body = body
            Me.Style = style
            Me.Title = title
        End Sub
		''' <summary>
		''' Chains to the three-argument constructor, so Callback stays Nothing unless this overload
		''' is used.
		''' </summary>
		Public Sub New(ByVal body As String, ByVal style As MsgBoxStyle, ByVal title As String, ByVal callback As Action(Of MsgBoxResult))
            Me.New(body, style, title)
            Me.Callback = callback
		End Sub

        Public Property Callback As Action(Of MsgBoxResult)
        Public Property Body As String
        Public Property Style As MsgBoxStyle
        Public Property Title As String
    End Class
End Namespace
