' Read-only wizard step for the welcome screen. It carries a title, an image source choice and
' whether cancelling is allowed, all fixed at construction and exposed for binding.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers.Wizard

Namespace ViewModels
Public Class WelcomeScreenStep
    Inherits WizardStepViewModelBase
    Private ReadOnly _isCancellable As Boolean
    Private ReadOnly _stepTitle As String
    Private ReadOnly _imageSource As WelcomeScreenImageSource

    Public Overrides ReadOnly Property IsCancellable As Boolean
        Get
            Return _isCancellable
        End Get
    End Property

    Public Overrides ReadOnly Property StepTitle As String
        Get
            Return _stepTitle
        End Get
    End Property

    Public ReadOnly Property ImageSource() As WelcomeScreenImageSource
        Get
            Return _imageSource
        End Get
    End Property

    ''' <summary>
    ''' The base class handles navigation and messaging, using the container and messenger passed
    ''' here.
    ''' </summary>
    Public Sub New(ByVal container As INavigateAWizard, ByVal title As String, ByVal image As WelcomeScreenImageSource,
                   ByVal canCancel As Boolean, messenger As IMessenger)
        MyBase.New(container, messenger)
        _stepTitle = title
        _imageSource = image
        _isCancellable = canCancel
    End Sub
End Class
End Namespace
