''' <summary>
''' Carries the result of GetOnlineStateAsync.
''' </summary>
Public Class OnlineStateEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' The value is set only in the constructor, so the args cannot change after they are raised.
    ''' </summary>
    Private ReadOnly _onlineState As OnlineStates

    Public ReadOnly Property OnlineState As OnlineStates
        Get
            Return _onlineState
        End Get
    End Property

    Public Sub New(onlineState As OnlineStates)
        _onlineState = onlineState
    End Sub
End Class
