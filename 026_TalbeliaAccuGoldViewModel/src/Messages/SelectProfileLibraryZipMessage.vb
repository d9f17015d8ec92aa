' MessageBase carrying an Action(Of String) success callback, held in a ReadOnly field and exposed
' read-only.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages

    Public Class SelectProfileLibraryZipMessage
        Inherits MessageBase

        ''' <summary>
        ''' Accepts Nothing without a check, so a receiver should test the callback before invoking
        ''' it.
        ''' </summary>
        Public Sub New(successCallback As Action(Of String))
            _successCallback = successCallback
        End Sub

        Private ReadOnly _successCallback As Action(Of String)

        Public ReadOnly Property SuccessCallback As Action(Of String)
            Get
                Return _successCallback
            End Get
        End Property
    End Class
End Namespace
