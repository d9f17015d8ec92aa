' Help toast with no behaviour of its own; each constructor forwards to a ToastBase constructor,
' so only the concrete type distinguishes it from the other toasts.
Namespace Toast
Public Class ToastHelp
    Inherits ToastBase

    ''' <summary>
    ''' Empty text is passed, leaving HasText False.
    ''' </summary>
    Public Sub New(title As String, closingMode As ToastClosingMode)
        MyBase.New(title, "", closingMode)
    End Sub


    Public Sub New(title As String, text As String, closingMode As ToastClosingMode)
        MyBase.New(title, text, closingMode)
    End Sub

    ''' <summary>
    ''' One-button form; no secondary callback, so that command merely closes the toast.
    ''' </summary>
    Public Sub New(title As String, text As String, primaryActionCallback As Action, primaryActionName As String)
        MyBase.New(title, text, primaryActionCallback, primaryActionName, Nothing, Nothing)
    End Sub

    Public Sub New(title As String, text As String, primaryActionCallback As Action, primaryActionName As String, secondaryActionCallback As Action, secondaryActionName As String)
        MyBase.New(title, text, primaryActionCallback, primaryActionName, secondaryActionCallback, secondaryActionName)
    End Sub

    ''' <summary>
    ''' Relies on the base default of empty text box content.
    ''' </summary>
    Public Sub New(title As String, text As String, primaryActionCallback As Action, primaryActionName As String, secondaryActionCallback As Action, secondaryActionName As String, cancelDialogActionCallback As Action, cancelDialogActionName As String)
        MyBase.New(title, text, primaryActionCallback, primaryActionName, secondaryActionCallback, secondaryActionName, cancelDialogActionCallback, cancelDialogActionName)
    End Sub

End Class
End Namespace
