' Wraps a GridViewModel that it creates from the given messenger, settings and profile menu, and
' ties that grid's lifetime to its own through the standard dispose pattern.
Imports GalaSoft.MvvmLight

Namespace ViewModels.Session
    Public Class ListViewModel
        Inherits ViewModelBase
        Implements IDisposable
        Private ReadOnly _gridViewModel As GridViewModel

        Public ReadOnly Property GridViewModel As GridViewModel
            Get
                Return _gridViewModel
            End Get
        End Property

        Private _isDisposed As Boolean

        Public Sub New(messenger As GalaSoft.MvvmLight.Messaging.IMessenger, settingsWrapper As SettingsWrapper, profileMenuViewModel As ProfileMenuViewModel)
            _gridViewModel = New GridViewModel(messenger, settingsWrapper, profileMenuViewModel)
        End Sub

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not _isDisposed Then
                ' The grid is disposed only on an explicit Dispose call, and the flag keeps this
                ' from happening more than once.
                If disposing Then _gridViewModel.Dispose()
            End If
            _isDisposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class
End Namespace
