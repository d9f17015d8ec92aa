' Info toast with no behaviour of its own; each constructor forwards to ToastBase, and it is the
' only toast kind here whose constructor accepts text box content.
Namespace Toast
Public Class ToastInfo
    Inherits ToastBase

    ''' <summary>
    ''' Empty text, so HasText is False.
    ''' </summary>
    Public Sub New(title As String, closingMode As ToastClosingMode)
        MyBase.New(title, "", closingMode)
    End Sub

    Public Sub New(title As String, text As String, closingMode As ToastClosingMode)
        MyBase.New(title, text, closingMode)
    End Sub

    ''' <summary>
    ''' One-button form; the secondary command just closes the toast.
    ''' </summary>
    Public Sub New(title As String, text As String, primaryActionCallback As Action, primaryActionName As String)
        MyBase.New(title, text, primaryActionCallback, primaryActionName, Nothing, Nothing)
    End Sub

    Public Sub New(title As String, text As String, primaryActionCallback As Action, primaryActionName As String, secondaryActionCallback As Action, secondaryActionName As String)
        MyBase.New(title, text, primaryActionCallback, primaryActionName, secondaryActionCallback, secondaryActionName)
    End Sub

    ''' <summary>
    ''' textBoxContent is forwarded, so an info toast can carry read-only content for which
    ''' HasTextBoxContent becomes True.
    ''' </summary>
    Public Sub New(title As String, text As String, primaryActionCallback As Action, primaryActionName As String, secondaryActionCallback As Action, secondaryActionName As String, cancelDialogActionCallback As Action, cancelDialogActionName As String, Optional textBoxContent As String = "")
        MyBase.New(title, text, primaryActionCallback, primaryActionName, secondaryActionCallback, secondaryActionName, cancelDialogActionCallback, cancelDialogActionName, textBoxContent)
    End Sub

End Class
End Namespace
