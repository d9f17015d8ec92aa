Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session

Namespace Messages.Navigation

  ''' <summary>
  ''' This message carries the container of the Profile of which the ProfileMenu must be shown.
  ''' </summary>
  Public Class ShowListProfileMenuMessage

    ''' <summary>
    ''' Set only in the constructor. The property has no setter, so receivers cannot swap the
    ''' container.
    ''' </summary>
    Private _profileContainer As GridProfileContainer
    Public ReadOnly Property ProfileContainer As GridProfileContainer
      Get
        Return Me._profileContainer
      End Get
    End Property
    Public Sub New(profileContainer As GridProfileContainer)
      Me._profileContainer = profileContainer
    End Sub
  End Class

End Namespace
