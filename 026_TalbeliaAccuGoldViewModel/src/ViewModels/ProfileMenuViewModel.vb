' Holds the profile collection and selected profile pair shown in a profile menu; a
' ShowProfileMenuMessage can replace both. It saves the current collection on SaveProfilesMessage
' and turns the disable-edit command into a DisableProfileEditMessage. ProfileSelected is the only
' property that raises change notifications.
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports Obdedex.MeasurementFramework.Profiles
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Main

Namespace ViewModels
Public Class ProfileMenuViewModel
    Inherits ViewModelBase

    Private _profiles As ViewingProfileCollectionViewModel
    Private _pair As MeasurementDisplayProfilePair

    Private _profileSelected As Boolean
    Private _DisableProfileEditCommand As RelayCommand
    Private _ProfileSelectionChangedCommand As RelayCommand

    Public Property Profiles As ViewingProfileCollectionViewModel
        Get
            Return _profiles
        End Get
        Set
            _profiles = Value
        End Set
    End Property

    Public Property Pair As MeasurementDisplayProfilePair
        Get
            Return _pair
        End Get
        Set
            _pair = Value
        End Set
    End Property

    Public Property ProfileSelected As Boolean
        Get
            Return _profileSelected
        End Get
        Set
            ' Set stores and raises PropertyChanged only when the value differs from the current
            ' one.
            MyBase.Set(_profileSelected, Value)
        End Set
    End Property

    Public Sub New(profileCollection As ViewingProfileCollectionViewModel, selectedPair As MeasurementDisplayProfilePair)
        ' With no messenger passed, MessengerInstance is the default messenger, not necessarily
        ' the one other view models received.
        MyBase.New
        _profiles = profileCollection
        _pair = selectedPair
        MessengerInstance.Register(Of ShowProfileMenuMessage)(Me, AddressOf UpdateProfileValues)
        MessengerInstance.Register(Of SaveProfilesMessage)(Me, AddressOf OnSaveProfiles)
        DisableProfileEditCommand = New TrackingRelayCommand(AddressOf OnDisableProfileEditCommand, NameOf(ProfileMenuViewModel), "SaveProfiles")
        _ProfileSelectionChangedCommand = New TrackingRelayCommand(AddressOf OnProfileSelectionChanged, NameOf(ProfileMenuViewModel), "ProfileSelectionChanged")
    End Sub

    ''' <summary>
    ''' Replaces both values without change notification, so bindings see them only when they next
    ''' read the properties.
    ''' </summary>
    Private Sub UpdateProfileValues(msg As ShowProfileMenuMessage)
        Profiles = msg.ProfileCollection
        Pair = msg.SelectedPair
    End Sub

    Private Sub OnDisableProfileEditCommand()
        MessengerInstance.Send(New DisableProfileEditMessage())
    End Sub

    ''' <summary>
    ''' Saves whichever collection is current, which may be one received from a
    ''' ShowProfileMenuMessage.
    ''' </summary>
    Private Sub OnSaveProfiles(msg As SaveProfilesMessage)
        _profiles.SaveProfiles()
    End Sub

    ''' <summary>
    ''' When editing is off, ProfileSelected goes True and then back to False, raising two
    ''' notifications a view can treat as a pulse. Otherwise it is only set to False, which raises
    ''' nothing if it already was.
    ''' </summary>
    Private Sub OnProfileSelectionChanged()
        If Not _profiles.IsEditEnabled Then
            ProfileSelected = True
        End If

        ProfileSelected = False
    End Sub

    Public Property DisableProfileEditCommand As RelayCommand
        Get
            Return _DisableProfileEditCommand
        End Get
        Set(value As RelayCommand)
            _DisableProfileEditCommand = value
        End Set
    End Property
    

    Public ReadOnly Property ProfileSelectionChangedCommand As RelayCommand
        Get
            Return _ProfileSelectionChangedCommand
        End Get
    End Property
End Class
End Namespace
