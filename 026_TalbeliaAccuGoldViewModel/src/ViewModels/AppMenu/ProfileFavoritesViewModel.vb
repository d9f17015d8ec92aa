' Presents two kinds of saved start points for a measuring-settings menu: favorite profiles read
' from a provider, and user-defined measuring settings sets that arrive by message. Neither list
' is edited here; user actions are turned into messenger messages or provider calls.
' ProfileFavoritesFiles re-queries the provider on every read and updates the visibility flags as
' a side effect, so raising a change for that property is how the favorites list gets refreshed.
' Measuring settings sets change only when an UpdateMeasuringSettingsSetsMessage arrives, and the
' last device state received by message decides whether settings may be used.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO.Abstractions
Imports System.Windows
Imports System.Windows.Controls
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Connection
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace ViewModels.AppMenu
    Public Class ProfileFavoritesViewModel
        Inherits ViewModelBase

#Region "Members And Properties"
        ReadOnly _fileSystem As IFileSystem
        ReadOnly _dispatcherHelper As IAmADispatcherHelper
        ReadOnly _profileFavoritesFilesProvider As IProvideFavoriteProfiles
        ReadOnly _yukonConnectionViewModel As YukonConnectionViewModel
        ''' <summary>
        ''' Set only inside the ProfileFavoritesFiles getter, so it stays False until a binding has
        ''' read that property at least once.
        ''' </summary>
        Private _showProfileFavoritesList As Boolean
        ''' <summary>
        ''' Holds Undefined until the first YukonStateChangedMessage, so AreSettingsEnabled reflects
        ''' whatever the UI state map gives for Undefined.
        ''' </summary>
        Private _lastState As YukonState = YukonState.Undefined
        Private _measuringSettingsItems As IEnumerable(Of MeasuringSettingsItem)

#Region "Bindable properties"

        Public ReadOnly Property IsOnline As Boolean
            Get
                Return _yukonConnectionViewModel.IsOnline
            End Get
        End Property

        '' Collection of profiles in the Preset Favorite list
        Public ReadOnly Property ProfileFavoritesFiles As Collection(Of ProfileFileItem)
            Get
                ' Each read asks the provider again using the injected file system, so the result
                ' follows whatever the provider currently holds.
                Dim favoriteProfiles = _profileFavoritesFilesProvider.
                    GetProfileFavorites(_fileSystem)

                ' The getter also updates the favorites flag and notifies both flags that depend
                ' on it, because ShowEmptyViewText needs the current favorites count as well as
                ' the settings sets.
                _showProfileFavoritesList = favoriteProfiles.Count > 0
                RaisePropertyChanged(NameOf(ShowProfileFavoritesList))
                RaisePropertyChanged(NameOf(ShowEmptyViewText))
                Return New Collection(Of ProfileFileItem)(favoriteProfiles)
            End Get
        End Property

        '' Property used to verify wether there are any Preset Favorites to display
        Public ReadOnly Property ShowProfileFavoritesList As Boolean
            Get
                Return _showProfileFavoritesList
            End Get
        End Property

        '' Collection of all user defined measuring settings
        Public Property MeasuringSettingsItems As Collection(Of MeasuringSettingsItem)
            Get
                ' Each read returns a new Collection instance, and a Nothing field is read as an
                ' empty list, so bindings never get Nothing.
                Return New Collection(Of MeasuringSettingsItem)(If(_measuringSettingsItems, New List(Of MeasuringSettingsItem)()))
            End Get
            Private Set(value As Collection(Of MeasuringSettingsItem))
                ' MvvmLight's Set stores the value and raises a change for this property when the
                ' value differs; the two flags below also read _measuringSettingsItems, so they
                ' are raised by hand.
                [Set](NameOf(MeasuringSettingsItems), _measuringSettingsItems, value, False)
                RaisePropertyChanged(NameOf(ShowMeasuringSettingsItems))
                RaisePropertyChanged(NameOf(ShowEmptyViewText))
            End Set
        End Property

        Public ReadOnly Property ShowMeasuringSettingsItems As Boolean
            Get
                ' Checks for Nothing before Any, since the field is Nothing until the first update
                ' message.
                Return _measuringSettingsItems IsNot Nothing AndAlso _measuringSettingsItems.Any()
            End Get
        End Property

        '' Property used to verify wether the empty favorites/recents notification can be shown.
        Public ReadOnly Property ShowEmptyViewText As Boolean
            Get
                ' True only when there are no measuring settings sets and no favorites, e.g. an
                ' empty settings list and a provider count of 0.
                Return (_measuringSettingsItems Is Nothing OrElse
                    Not _measuringSettingsItems.Any()) AndAlso
                    Not _showProfileFavoritesList
            End Get
        End Property

        Public ReadOnly Property AreSettingsEnabled As Boolean
            Get
                ' Evaluated from the stored state, so the change notification raised in
                ' OnStateChangedMessage is what makes the view re-read it.
                Return CanChangeSettings(_lastState)
            End Get
        End Property

#End Region

#Region "Bindable commands"
        ''' Command for handling the drop event over a Preset Favorites element
        Public ReadOnly Property ProfileFavoritesDropHandler As ProfileFavoritesDropHandler

        '' Command for removing Preset Favorites
        Public ReadOnly Property RemoveProfileFavoriteCommand As RelayCommand(Of String)

        '' Command for remembering to show a specific profile in the profile library
        Public ReadOnly Property ViewProfileCommand As RelayCommand(Of String)

        '' Command used to start a selected Preset Favorite
        Public ReadOnly Property OpenPresetFavoriteCommand As RelayCommand(Of RoutedEventArgs)

        '' Command used to start a user defined measuring settings
        Public ReadOnly Property OpenMeasuringSettingsSetCommand As RelayCommand(Of RoutedEventArgs)

        '' Command used to edit the user defined title of measuring settings
        Public ReadOnly Property EditMeasuringSettingsSetTitleCommand As RelayCommand(Of MeasuringSettingsItem)

        '' Command used to delete a user defined measuring settings
        Public ReadOnly Property DeleteMeasuringSettingsSetCommand As RelayCommand(Of Guid)
#End Region
#End Region

#Region "Constructor"

        Public Sub New(messenger As GalaSoft.MvvmLight.Messaging.IMessenger,
                       profileFavoritesFilesProvider As IProvideFavoriteProfiles,
                       yukonConnectionViewModel As YukonConnectionViewModel)

            ' Supplies the real file system and dispatcher helper; the second constructor accepts
            ' them as parameters so other implementations can be passed in.
            Me.New(messenger, New FileSystem(), New DispatcherHelper(), profileFavoritesFilesProvider, yukonConnectionViewModel)
        End Sub

        Public Sub New(messenger As GalaSoft.MvvmLight.Messaging.IMessenger,
                       fileSystem As IFileSystem,
                       dispatcherHelper As IAmADispatcherHelper,
                       profileFavoritesFilesProvider As IProvideFavoriteProfiles,
                       yukonConnectionViewModel As YukonConnectionViewModel)

            MyBase.New(messenger)

            _fileSystem = fileSystem
            _dispatcherHelper = dispatcherHelper
            _profileFavoritesFilesProvider = profileFavoritesFilesProvider
            _yukonConnectionViewModel = yukonConnectionViewModel

            ' The commands and the drop handler must exist before the handlers below are attached
            ' to them.
            ProfileFavoritesDropHandler = New ProfileFavoritesDropHandler()
            RemoveProfileFavoriteCommand = New RelayCommand(Of String)(AddressOf OnRemoveProfileFavorite)
            ViewProfileCommand = New RelayCommand(Of String)(AddressOf OnViewProfile)
            OpenPresetFavoriteCommand = New RelayCommand(Of RoutedEventArgs)(AddressOf OnOpenPresetFavorite)
            OpenMeasuringSettingsSetCommand = New RelayCommand(Of RoutedEventArgs)(AddressOf OnOpenMeasuringSettingsSet)
            EditMeasuringSettingsSetTitleCommand = New RelayCommand(Of MeasuringSettingsItem)(AddressOf OnEditMeasuringSettingsSetTitle)
            DeleteMeasuringSettingsSetCommand = New RelayCommand(Of Guid)(AddressOf OnDeleteMeasuringSettingsSet)

            '' Configure Preset Favorites handling.
            AddHandler ProfileFavoritesDropHandler.FavoritesOrderChanged, AddressOf OnProfileFavoritesOrderChanged
            ' Provider changes refresh the list through UpdateProfileFavoritesList, which moves
            ' the notification onto the UI thread.
            AddHandler _profileFavoritesFilesProvider.FavoritesChanged, AddressOf OnFavoritesChanged
            ' Only IsOnline is passed on from the connection view model; see
            ' OnYukonConnectionViewModelPropertyChanged.
            AddHandler _yukonConnectionViewModel.PropertyChanged, AddressOf OnYukonConnectionViewModelPropertyChanged

            ' RaisePropertyChanged with an empty name tells WPF that every property changed, so
            ' all bound texts are read again.
            MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, Sub(msg)
                                                                                 '' When the user changes the language of the graphical user interface,
                                                                                 '' the resource file used for commands and labels changes as well.
                                                                                 '' Thus, a change of the display language can be detected by the resource file property changed event.
                                                                                 RaisePropertyChanged(String.Empty)
                                                                             End Sub)

            ' The received state is kept for AreSettingsEnabled.
            MessengerInstance.Register(Of YukonStateChangedMessage)(Me, AddressOf OnStateChangedMessage)

            '' A new library of user defined profiles was loaded
            MessengerInstance.Register(Of ProfileLibraryImportFinishedMessage)(Me, AddressOf OnProfileLibraryImportFinished)

            ' This message is the only source of MeasuringSettingsItems.
            MessengerInstance.Register(Of UpdateMeasuringSettingsSetsMessage)(Me, AddressOf OnUpdateMeasuringSettingsSets)

        End Sub

#End Region

#Region "Private methods"
        ''' <summary>
        ''' Nothing is removed here; the list shown changes only when the next
        ''' UpdateMeasuringSettingsSetsMessage arrives.
        ''' </summary>
        Private Sub OnDeleteMeasuringSettingsSet(id As Guid)
            MessengerInstance.Send(New DeleteMeasuringSettingsSetMessage(id))
        End Sub

        Private Sub OnEditMeasuringSettingsSetTitle(item As MeasuringSettingsItem)
            ' The toast callback compares the text entered with the current title and sends an
            ' edit message only when they differ, so confirming an unchanged title sends nothing.
            Dim toast = New ToastUserInput(
                My.Resources.ViewModelResources.Toast_EditSettingsProfileTitle_Title,
                Sub(newTitle)
                    If newTitle <> item.Title Then
                        MessengerInstance.Send(New EditMeasuringSettingsSetTitleMessage(item, newTitle))
                    End If
                End Sub,
                My.Resources.ViewModelResources.Toast_DefaultPrimaryActionName_Text,
                Nothing,
                My.Resources.ViewModelResources.Toast_DefaultCancelActionName_Text,
                item.Title
                )
            ' The toast is shown by whoever handles ShowToastMessage; this view model only builds
            ' it.
            MessengerInstance.Send(New ShowToastMessage(toast))
        End Sub

        Private Sub OnOpenMeasuringSettingsSet(args As RoutedEventArgs)
            ' The command must be bound with a ListView as the event source, otherwise DirectCast
            ' throws an InvalidCastException.
            Dim listView = DirectCast(args.Source, ListView)
            If listView.SelectedItem IsNot Nothing Then

                '' Clear the selected item and index to allow users tu open the same favorite multiple times in a row.
                '' Otherwise the binding won't trigger if an item was previously selected and then unselected.
                Dim item As MeasuringSettingsItem = DirectCast(listView.SelectedItem, MeasuringSettingsItem)
                listView.SelectedItem = Nothing
                listView.SelectedIndex = -1

                ' Turns the stored item into the settings values carried by the start message.
                Dim settingsValues = MeasuringSettingsItemDataConverter.GetSettings(item)

                ' Measuring is requested first and the settings dialog is closed second.
                MessengerInstance.Send(New SetManualSettingsAndStartMeasuringMessage(settingsValues))
                MessengerInstance.Send(New Messages.Navigation.CloseMeasuringSettingsDialogMessage())
            End If
        End Sub

        Private Sub OnUpdateMeasuringSettingsSets(message As UpdateMeasuringSettingsSetsMessage)
            ' Assigning through the private setter also raises the change for
            ' ShowMeasuringSettingsItems and ShowEmptyViewText.
            MeasuringSettingsItems = New Collection(Of MeasuringSettingsItem)(message.Content)
        End Sub
        ''' <summary>
        ''' Update the profile library and remove any unavailable Preset Favorites
        ''' </summary>
        Private Sub OnProfileLibraryImportFinished(message As ProfileLibraryImportFinishedMessage)
            ' The order matters: the library reload is requested, then favorites whose profiles no
            ' longer exist are removed, then the list is re-read from the provider.
            MessengerInstance.Send(New ReloadProfileLibraryMessage)
            _profileFavoritesFilesProvider.RemoveUnavailableProfiles(Me._fileSystem)
            RaisePropertyChanged(NameOf(ProfileFavoritesFiles))
        End Sub

        Private Sub OnYukonConnectionViewModelPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
            ' Any other property change on the connection view model is ignored.
            If e.PropertyName Is NameOf(YukonConnectionViewModel.IsOnline) Then
                RaisePropertyChanged(NameOf(IsOnline))
            End If
        End Sub

        Private Sub OnStateChangedMessage(msg As YukonStateChangedMessage)
            ' Stores the state so that AreSettingsEnabled can be evaluated later, then notifies
            ' the binding.
            _lastState = msg.Content

            RaisePropertyChanged(NameOf(AreSettingsEnabled))
        End Sub

        Private Sub OnOpenPresetFavorite(args As RoutedEventArgs)
            Dim listView = DirectCast(args.Source, ListView)
            If listView.SelectedItem IsNot Nothing Then

                '' Clear the selected item and index to allow users tu open the same favorite multiple times in a row.
                '' Otherwise the binding won't trigger if an item was previously selected and then unselected.
                Dim id = DirectCast(listView.SelectedItem, ProfileFileItem).Id
                listView.SelectedItem = Nothing
                listView.SelectedIndex = -1


                ' Message user
                MessengerInstance.Send(New SetLibraryPresetAndStartMeasuringMessage(id))
                ' As with measuring settings sets, the start request is sent before the dialog is
                ' closed.
                MessengerInstance.Send(New Messages.Navigation.CloseMeasuringSettingsDialogMessage())
            End If
        End Sub

        Private Sub OnRemoveProfileFavorite(profileId As String)
            ' This handler raises no property change of its own; a refresh of the list goes
            ' through OnFavoritesChanged.
            _profileFavoritesFilesProvider.Remove(profileId)
        End Sub

        Private Sub OnViewProfile(profileId As String)
            ' Switches to the library tab first, so the profile is requested after the tab is
            ' being shown.
            OnGoToPresetsTab()

            ' Message user
            MessengerInstance.Send(New ViewProfileInProfileLibraryMessage(profileId))
        End Sub

        Private Sub OnGoToPresetsTab()
            MessengerInstance.Send(New Messages.Navigation.GoToMeasuringSettingProfileLibraryTabMessage())
        End Sub

#Region "PresetFavorites handling"
        Private Sub OnProfileFavoritesOrderChanged(sender As Object, e As ProfileFavoritesOrderChangedEventArgs)
            ' The new order is stored through the provider with the file system, then the
            ' displayed list is refreshed.
            _profileFavoritesFilesProvider.Reorder(_fileSystem, e.Item, e.InsertIndex)
            UpdateProfileFavoritesList()
        End Sub

        Private Sub OnFavoritesChanged(sender As Object, e As EventArgs)
            UpdateProfileFavoritesList()
        End Sub

        Private Sub UpdateProfileFavoritesList()
            ' Provider events may arrive on a non-UI thread; the change is raised on the UI
            ' thread, where the binding reads ProfileFavoritesFiles again and the flags are
            ' updated by its getter.
            _dispatcherHelper.CheckBeginInvokeOnUI(
                Sub()
                    RaisePropertyChanged(NameOf(ProfileFavoritesFiles))
                End Sub)
        End Sub


#End Region
#End Region

#Region "Helper"
        Private Shared Function CanChangeSettings(state As YukonState) As Boolean
            ' Settings are enabled only when the default UI state map gives CanChangeSettings for
            ' the given device state.
            Return KlondikeUiStateMapFactory.Default(state).
                SettingsMenuState = SettingsMenuState.CanChangeSettings
        End Function
#End Region
    End Class
End Namespace
