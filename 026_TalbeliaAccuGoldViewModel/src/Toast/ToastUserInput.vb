' Toast that asks for user input, forwarding the title, primary and cancel actions and the default
' input text to ToastBase.
Imports System
Namespace Toast
Public Class ToastUserInput : Inherits ToastBase
    Public Sub New(title As String, primaryActionCallback As Global.System.Action(Of String), primaryActionName As String, cancelDialogActionCallback As Global.System.Action, cancelDialogActionName As String, userInputDefaultText As String)
        ' The two base arguments after the primary action name are passed as Nothing.
        MyBase.New(title, primaryActionCallback, primaryActionName, Nothing, Nothing, cancelDialogActionCallback, cancelDialogActionName, userInputDefaultText)
    End Sub
End Class
End Namespace
