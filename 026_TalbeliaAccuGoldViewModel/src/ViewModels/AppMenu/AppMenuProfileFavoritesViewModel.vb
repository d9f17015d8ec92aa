' View model for the app menu's list of favorite profiles. The favorites list is re-read whenever
' the provider's FavoritesChanged event fires, the drop handler reports a reorder, or a profile
' library import finishes. It also tracks the device connection and state so the view can enable
' settings and show online status. Reading ProfileFavoritesFiles also updates ShowFavoritesList,
' so ShowFavoritesList is only current after that property has been read. The commands act by
' sending messenger messages (start a preset, view a profile, switch tab, close the menu) or by
' calling the provider directly.
Imports System.IO.Abstractions
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Translations
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Connection
Imports Talbelia.Astatine.Yukon
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging

Namespace ViewModels.AppMenu

Public Class AppMenuProfileFavoritesViewModel
    Inherits ViewModelBase

    Private _showFavoritesList As Boolean
    ReadOnly _fileSystem As IFileSystem
    Private ReadOnly _dispatcherHelper As IAmADispatcherHelper
    Private ReadOnly _profileFavoritesFilesProvider As IProvideFavoriteProfiles
    Private ReadOnly _yukonConnectionViewModel As YukonConnectionViewModel

    ''' <summary>
    ''' Stays Off until the first YukonStateChangedMessage arrives, so AreSettingsEnabled reflects
    ''' the Off mapping until then.
    ''' </summary>
    Private _lastState As YukonState = YukonState.Off

    ''' <summary>
    ''' Class constructor
    ''' </summary>
    Public Sub New(messenger As IMessenger, profileFavoritesFilesProvider As IProvideFavoriteProfiles, yukonConnectionViewModel As YukonConnectionViewModel)
        ' Supplies the real file system and dispatcher helper; the other constructor lets callers
        ' inject their own.
        Me.New(messenger, New FileSystem, New DispatcherHelper, profileFavoritesFilesProvider, yukonConnectionViewModel)
    End Sub

    Public Sub New(messenger As IMessenger, fileSystem As IFileSystem, dispatcherHelper As IAmADispatcherHelper, profileFavoritesFilesProvider As IProvideFavoriteProfiles, yukonConnectionViewModel As YukonConnectionViewModel)
        MyBase.New(messenger)
        _fileSystem = fileSystem
        _dispatcherHelper = dispatcherHelper
        _profileFavoritesFilesProvider = profileFavoritesFilesProvider
        _yukonConnectionViewModel = yukonConnectionViewModel

        ' ProfileFavoritesDropHandler is already set here because VB runs property initializers
        ' right after MyBase.New, before the rest of this body.
        AddHandler ProfileFavoritesDropHandler.FavoritesOrderChanged, AddressOf OnProfileFavoritesOrderChanged
        AddHandler _profileFavoritesFilesProvider.FavoritesChanged, AddressOf OnFavoritesChanged
        AddHandler _yukonConnectionViewModel.PropertyChanged, AddressOf OnYukonConnectionViewModelPropertyChanged

        ' An empty property name tells bindings that every property changed, so all displayed text
        ' is re-read in the new language.
        MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, Sub(msg) RaisePropertyChanged(String.Empty))
        MessengerInstance.Register(Of YukonStateChangedMessage)(Me, AddressOf OnStateChangedMessage)
        MessengerInstance.Register(Of ProfileLibraryImportFinishedMessage)(Me, AddressOf OnProfileLibraryImportFinished)
    End Sub

    ''' <summary>
    ''' Asks for the library to reload first, then has the provider prune favorites it reports as
    ''' unavailable using the file system, and only then re-reads the list.
    ''' </summary>
    Private Sub OnProfileLibraryImportFinished(message As ProfileLibraryImportFinishedMessage)
        MessengerInstance.Send(Of ReloadProfileLibraryMessage)(New ReloadProfileLibraryMessage)
        _profileFavoritesFilesProvider.RemoveUnavailableProfiles(_fileSystem)
        RaisePropertyChanged(NameOf(ProfileFavoritesFiles))
    End Sub

    Private Sub OnYukonConnectionViewModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        If e.PropertyName Is NameOf(YukonConnectionViewModel.IsOnline) Then
            ' Forwards the change under the same name, which matches this class's own IsOnline
            ' wrapper property.
            RaisePropertyChanged(NameOf(YukonConnectionViewModel.IsOnline))
        End If
    End Sub

    Public ReadOnly Property IsOnline As Boolean
        Get
            Return _yukonConnectionViewModel.IsOnline
        End Get
    End Property

    Public ReadOnly Property ProfileFavoritesFiles As Collections.ObjectModel.Collection(Of ProfileFileItem)
        Get
            ' Each read queries the provider again, and it also updates ShowFavoritesList; for
            ' example, zero files sets it to False.
            Dim files = _profileFavoritesFilesProvider.GetProfileFavorites(_fileSystem)
            _showFavoritesList = files.Count > 0
            RaisePropertyChanged(NameOf(ShowFavoritesList))
            ' A new Collection wraps the files on every read.
            Return New Collections.ObjectModel.Collection(Of ProfileFileItem)(files)
        End Get
    End Property

    Public ReadOnly Property ShowFavoritesList As Boolean
        Get
            Return _showFavoritesList
        End Get
    End Property

    Public ReadOnly Property AreSettingsEnabled As Boolean
        Get
            ' Uses the most recently received device state, not a live query.
            Return CanChangeSettings(_lastState)
        End Get
    End Property

    Private Sub OnStateChangedMessage(msg As YukonStateChangedMessage)
        _lastState = msg.Content
        RaisePropertyChanged(NameOf(AreSettingsEnabled))
    End Sub

    Public ReadOnly Property ProfileFavoritesDropHandler As New ProfileFavoritesDropHandler

    Public ReadOnly Property RemoveProfileFavoriteCommand As New RelayCommand(Of String)(AddressOf OnRemoveProfileFavorite)

    Public ReadOnly Property ViewProfileCommand As New RelayCommand(Of String)(AddressOf OnViewProfile)

    Public ReadOnly Property OpenPresetFavoriteCommand As New RelayCommand(Of Windows.RoutedEventArgs)(AddressOf OnOpenPresetFavorite)

    Private Sub OnOpenPresetFavorite(args As Windows.RoutedEventArgs)
        ' Expects the routed event to come from a ListView; any other source makes the cast throw.
        Dim senderListview As System.Windows.Controls.ListView = CType(args.Source, System.Windows.Controls.ListView)
        If senderListview.SelectedItem Is Nothing Then
            Return
        End If

        Dim selectedProfile As ProfileFileItem = CType(senderListview.SelectedItem, ProfileFileItem)
        ' The id is captured before the selection is cleared, since the selected item is gone
        ' afterward.
        Dim profileId = selectedProfile.Id
        ' Clearing the selection means the list shows nothing selected after the preset starts,
        ' and the same entry can be chosen again.
        senderListview.SelectedItem = Nothing
        senderListview.SelectedIndex = -1
        MessengerInstance.Send(Of SetLibraryPresetAndStartMeasuringMessage)(New SetLibraryPresetAndStartMeasuringMessage(profileId))
        CloseAppMenu()
    End Sub

    Private Sub CloseAppMenu()
        MessengerInstance.Send(Of CloseAppMenuMessage)(New CloseAppMenuMessage())
    End Sub

    Private Sub OnRemoveProfileFavorite(profileId As String)
        ' No refresh happens here; the list updates only if the provider raises FavoritesChanged.
        _profileFavoritesFilesProvider.Remove(profileId)
    End Sub

    Private Sub OnViewProfile(profileId As String)
        ' Switches to the presets tab before asking the library to show the profile.
        OnGoToPresetsTab()
        MessengerInstance.Send(Of ViewProfileInProfileLibraryMessage)(New ViewProfileInProfileLibraryMessage(profileId))
    End Sub

    Private Sub OnGoToPresetsTab()
        MessengerInstance.Send(Of GoToAppMenuPresetsTabMessage)(New GoToAppMenuPresetsTabMessage())
    End Sub

    Private Sub OnProfileFavoritesOrderChanged(sender As Object, e As ProfileFavoritesOrderChangedEventArgs)
        ' The provider applies the new order first, then the list is refreshed so the view reads
        ' it back.
        _profileFavoritesFilesProvider.Reorder(_fileSystem, e.Item, e.InsertIndex)
        UpdateProfileFavoritesList()
    End Sub

    Private Sub OnFavoritesChanged(sender As Object, e As EventArgs)
        UpdateProfileFavoritesList()
    End Sub

    Private Sub UpdateProfileFavoritesList()
        ' Both refresh paths go through the dispatcher helper's CheckBeginInvokeOnUI rather than
        ' raising the notification directly.
        _dispatcherHelper.CheckBeginInvokeOnUI(Sub() RaisePropertyChanged(NameOf(ProfileFavoritesFiles)))
    End Sub

    Private Shared Function CanChangeSettings(state As YukonState) As Boolean
        ' Settings count as enabled only when the default state map gives CanChangeSettings for
        ' this state.
        Return KlondikeUiStateMapFactory.Default.Item(state).SettingsMenuState = SettingsMenuState.CanChangeSettings
    End Function

End Class

End Namespace
