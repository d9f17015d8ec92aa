' Selects how a toast closes; instances come from the factories AutoHide() and
' WithUserConfirmation().
Namespace Toast
Public Class ToastClosingMode
    Private _isAutoHide As Boolean

    ''' <summary>
    ''' Typed Object although it holds a Boolean, so callers convert it, as ToastBase does with
    ''' CBool.
    ''' </summary>
    Public ReadOnly Property IsAutoHide As Object
        Get
            Return _isAutoHide
        End Get
    End Property

    ''' <summary>
    ''' Protected, so outside code obtains instances through the factories or a subclass.
    ''' </summary>
    Protected Sub New(isAutoHide As Boolean)
        Me._isAutoHide = isAutoHide
    End Sub

    Public Shared Function AutoHide() As ToastClosingMode
        Return New ToastClosingMode(True)
    End Function

    Public Shared Function WithUserConfirmation() As ToastClosingMode
        Return New ToastClosingMode(False)
    End Function
End Class
End Namespace
