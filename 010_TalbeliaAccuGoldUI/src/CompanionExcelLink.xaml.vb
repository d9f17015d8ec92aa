Imports Talbelia.AccuGold.ViewModel

Public Class CompanionExcelLink

    ''' <summary>
    ''' Gets the view model associated with the view
    ''' </summary>
    Public Shadows ReadOnly Property DataContext As Talbelia.AccuGold.ViewModel.ViewModels.CompanionExcelLinkViewModel
        Get
            ' Typed view of the base DataContext; CType throws if the context holds another type.
            Return CType(MyBase.DataContext, Talbelia.AccuGold.ViewModel.ViewModels.CompanionExcelLinkViewModel)
        End Get
    End Property

    Public Sub New()
        InitializeComponent()

    End Sub


End Class
