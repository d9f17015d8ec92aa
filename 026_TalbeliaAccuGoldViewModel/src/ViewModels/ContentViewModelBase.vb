' Abstract base for content view models that expose a Header and follow the IDisposable pattern.
' Dispose() calls Dispose(True) and suppresses finalization, and subclasses override
' Dispose(Boolean) to add their own cleanup.
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Header

Namespace ViewModels
Public MustInherit Class ContentViewModelBase
	Inherits ViewModelBase
	Implements IDisposable

	Public MustOverride Property Header As HeaderBase

	Public Sub New(messenger As IMessenger)
		MyBase.New(messenger)
	End Sub

	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not _isDisposed Then
		End If
		_isDisposed = True
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

#Region "Fields"
	Private _isDisposed As Boolean
#End Region
End Class
End Namespace
