' Plain class carrying a ViewingProfileCollectionViewModel and a selected
' MeasurementDisplayProfilePair. The constructor stores both in private fields, and explicit
' getters expose them read-only.
Imports Obdedex.MeasurementFramework.Profiles
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Main

Namespace Messages.Navigation
    Public Class ShowProfileMenuMessage
        ''' <summary>
        ''' Stores both arguments as given; either may be Nothing, since nothing checks them.
        ''' </summary>
        Public Sub New(profileCollection As ViewingProfileCollectionViewModel, selectedPair As MeasurementDisplayProfilePair)
            Me._profileCollection = profileCollection
            Me._selectedPair = selectedPair
        End Sub

        Public ReadOnly Property ProfileCollection As ViewingProfileCollectionViewModel
            Get
                Return _profileCollection
            End Get
        End Property

        Public ReadOnly Property SelectedPair As MeasurementDisplayProfilePair
            Get
                Return _selectedPair
            End Get
        End Property

        ''' <summary>
        ''' These fields are not declared ReadOnly, but only the constructor assigns them here.
        ''' </summary>
        Private _profileCollection As ViewingProfileCollectionViewModel
        Private _selectedPair As MeasurementDisplayProfilePair
    End Class
End Namespace
