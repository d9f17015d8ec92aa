' Empty view model with a parameterless constructor and no state of its own.
Imports GalaSoft.MvvmLight

Namespace ViewModels
Public Class DesktopViewModel
	Inherits ViewModelBase

	Public Sub New()
	End Sub

End Class
End Namespace
