' Drives a browsable profile library. It loads the tree lazily from a provider, wraps the entries
' of the currently shown folder in folder, category and profile view models, and tracks the
' selected profile for the apply command. Every navigation goes through NavigateTo, which picks a
' folder or category-folder view model for an entry. Then, on the UI dispatcher, it swaps
' SelectedFolder, rebuilds CurrentEntries and highlights the entry that is, or contains, the
' selected profile. Messenger messages drive loading, reloading, language changes and jumps to a
' given profile. _originalSelectedProfile remembers the last applied profile so that closing the
' settings dialog can return to it.
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device
Imports Talbelia.AccuGold.ViewModel.ViewModels.Helpers
Imports Talbelia.Astatine.Yukon
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports GalaSoft.MvvmLight.Messaging
Imports System.IO.Abstractions

Public Class ProfileTreeViewModel
    Inherits ViewModelBase

    Private ReadOnly _treeProvider As IProfileTreeProvider
    Private ReadOnly _fileSystem As IFileSystem
    Private ReadOnly _dispatcherHelper As IAmADispatcherHelper
    Private ReadOnly _profileFavoritesAdapter As ProfileFavoritesAdapter
    ''' <summary>
    ''' Top folder built in Init whose children are the loaded tree's top entries.
    ''' </summary>
    Private _root As ProfileTreeFolderEntry
    ''' <summary>
    ''' Nothing means not loaded. Init loads only when this is Nothing, so clearing it forces a
    ''' reload on the next Init.
    ''' </summary>
    Private _tree As ProfileTree

    Private _selectedFolder As ProfileTreeFolderViewModel
    Private _selectedProfile As ProfileTreeProfileViewModel
    ''' <summary>
    ''' Profile last applied or requested through SetLibraryPresetAndStartMeasuringMessage. Unlike
    ''' _selectedProfile, it does not change on every click, and it is restored when the settings
    ''' dialog closes.
    ''' </summary>
    Private _originalSelectedProfile As ProfileTreeProfileViewModel
    ''' <summary>
    ''' Replaced by a new list on each navigation rather than modified, so bindings get a new
    ''' reference when the CurrentEntries change is raised.
    ''' </summary>
    Private _currentEntries As List(Of ViewModelBase) = New List(Of ViewModelBase)
    Private _selectedItem As ViewModelBase
    ''' <summary>
    ''' Starts as Unknown until the first YukonStateChangedMessage arrives; it feeds
    ''' CanChangeSettings for ApplyCommand.
    ''' </summary>
    Private _lastState As YukonState = YukonState.Unknown

    Public ReadOnly Property SelectedFolder As ProfileTreeFolderViewModel
        Get
            Return _selectedFolder
        End Get
    End Property

    Public ReadOnly Property SelectedProfile As ProfileTreeProfileViewModel
        Get
            Return _selectedProfile
        End Get
    End Property

    Public ReadOnly Property CurrentEntries As List(Of ViewModelBase)
        Get
            Return _currentEntries
        End Get
    End Property

    Public ReadOnly Property IsCurrentEntriesListEmpty As Boolean
        Get
            Return _currentEntries.Count = 0
        End Get
    End Property

    Public Property SelectedItem As ViewModelBase
        Get
            Return _selectedItem
        End Get

        Set(value As ViewModelBase)
            ' Always raises the notification, even when the value is unchanged.
            _selectedItem = value
            RaisePropertyChanged("SelectedItem")
        End Set
    End Property

    Public ReadOnly Property IsRootLayerVisible As Boolean
        Get
            ' Uses Is, so the result is true when both sides are the same Id object, and also when
            ' both are Nothing before Init has run.
            Return _selectedFolder?.Model.Id Is _root?.Id
        End Get
    End Property

    ''' <summary>
    ''' Both commands share CanGoBack, so going to the root is disabled exactly when going back is.
    ''' </summary>
    Public ReadOnly Property GoToRootCommand As _
        RelayCommand = New RelayCommand(AddressOf OnGoToRootCommand, AddressOf CanGoBack)

    Public ReadOnly Property GoBackCommand As _
        RelayCommand = New RelayCommand(AddressOf OnGoBackCommand, AddressOf CanGoBack)

    Public ReadOnly Property SelectItemCommand As _
        RelayCommand(Of ViewModelBase) = New RelayCommand(Of ViewModelBase)(AddressOf OnSelectItemCommand)

    ''' <summary>
    ''' CanExecute is requeried explicitly wherever _selectedProfile or _lastState changes.
    ''' </summary>
    Public ReadOnly Property ApplyCommand As RelayCommand = New RelayCommand(AddressOf OnApplyCommand, AddressOf OnCanApply)

    Public Sub New(
        provider As IProfileTreeProvider,
        fileSystem As IFileSystem,
        dispatcherHelper As IAmADispatcherHelper,
        profileFavoritesAdapter As ProfileFavoritesAdapter,
        Messenger As IMessenger
    )
        ' Passing the messenger to the base makes MessengerInstance this messenger for every
        ' Register and Send below.
        MyBase.New(Messenger)
        _treeProvider = provider
        _fileSystem = fileSystem
        _dispatcherHelper = dispatcherHelper
        _profileFavoritesAdapter = profileFavoritesAdapter

        MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, AddressOf OnDisplayLanguageChangedMessage)
        MessengerInstance.Register(Of YukonStateChangedMessage)(Me, AddressOf OnStateChangedMessage)

        MessengerInstance.Register(Of CloseMeasuringSettingsDialogMessage)(
            Me,
            AddressOf OnCloseMeasuringSettingsDialogMessage
        )

        MessengerInstance.Register(Of ViewProfileInProfileLibraryMessage)(
            Me,
            AddressOf OnViewProfileInProfileLibraryMessage
        )

        MessengerInstance.Register(Of SetLibraryPresetAndStartMeasuringMessage)(
            Me,
            AddressOf OnSetLibraryPresetAndStartMeasuringMessage
        )

        MessengerInstance.Register(Of ReloadProfileLibraryMessage)(
            Me,
            AddressOf OnReloadProfileLibraryMessage
        )
    End Sub

    Private Sub OnSetLibraryPresetAndStartMeasuringMessage(msg As SetLibraryPresetAndStartMeasuringMessage)
        ' Init does nothing if the tree is already loaded, so the profile is looked up in the
        ' current tree.
        Init()
        ShowProfileById(msg.PresetId)
        ' Recorded after ShowProfileById so that it refers to the view model that call just
        ' created.
        _originalSelectedProfile = _selectedProfile
    End Sub

    Private Sub OnViewProfileInProfileLibraryMessage(msg As ViewProfileInProfileLibraryMessage)
        Init()
        ' Unlike the preset message, this leaves _originalSelectedProfile alone, so closing the
        ' settings dialog returns to the last applied profile rather than this one.
        ShowProfileById(msg.ProfileId)
    End Sub

    Private Sub ShowProfileById(id As String)
        Dim profileEntry = _treeProvider.GetProfileById(id, _tree)
        ' A fresh view model is built instead of reusing one from CurrentEntries. Highlighting
        ' matches by Id, so this separate instance still marks the right entry.
        Dim profileViewModel = New ProfileTreeProfileViewModel(
            profileEntry,
            _profileFavoritesAdapter,
            New FileSystem()
        )
        _selectedProfile = profileViewModel
        RaisePropertyChanged("SelectedProfile")
        ApplyCommand.RaiseCanExecuteChanged()
        ' The parent entry goes through the entry overload of NavigateTo, so the category redirect
        ' and the category-folder choice are applied here too.
        NavigateTo(_selectedProfile.Model.Parent)
    End Sub

    Private Sub OnGoToRootCommand()
        NavigateTo(_root)
    End Sub

    Private Sub OnCloseMeasuringSettingsDialogMessage(obj As CloseMeasuringSettingsDialogMessage)
        ' Nothing can be restored before the tree has been loaded.
        If _tree Is Nothing Then Return

        If _originalSelectedProfile IsNot Nothing Then
            _selectedProfile = _originalSelectedProfile
            RaisePropertyChanged("SelectedProfile")
            ' ApplyCommand is not requeried here, although _selectedProfile may change.
            NavigateTo(_selectedProfile.Model.Parent)
        Else
            OnGoToRootCommand()
        End If
    End Sub

    Private Sub OnStateChangedMessage(msg As YukonStateChangedMessage)
        _lastState = msg.Content
        ApplyCommand.RaiseCanExecuteChanged()
    End Sub

    Private Sub OnApplyCommand()
        If _selectedProfile IsNot Nothing Then
            Dim selectedProfileId = _selectedProfile.Model.Id
            _originalSelectedProfile = _selectedProfile
            ' The messenger also delivers this message to this class's own handler, which calls
            ' Init and ShowProfileById and records _originalSelectedProfile again.
            MessengerInstance.Send(New SetLibraryPresetAndStartMeasuringMessage(selectedProfileId))
        End If
    End Sub

    Private Function OnCanApply() As Boolean
        Return CanChangeSettings(_lastState) AndAlso _selectedProfile IsNot Nothing
    End Function

    Private Shared Function CanChangeSettings(state As YukonState) As Boolean
        ' Maps the device state to a UI state through the default map; only the CanChangeSettings
        ' settings-menu state enables apply.
        Dim uiState = KlondikeUiStateMapFactory.Default(state)
        Return uiState.SettingsMenuState = SettingsMenuState.CanChangeSettings
    End Function

    Private Sub OnDisplayLanguageChangedMessage(obj As DisplayLanguageChangedMessage)
        ' Only the tree is dropped and the remembered original profile is looked up again in the
        ' new tree. The selected profile and folder still point at entries of the previous tree
        ' until they are replaced.
        _tree = Nothing
        ' The tree is Nothing here, so Init reloads it and navigates to the root.
        Init()
        If _originalSelectedProfile IsNot Nothing Then
            ' Rebuilt so that it wraps the entry with the same Id taken from the tree loaded after
            ' the language change.
            _originalSelectedProfile = New ProfileTreeProfileViewModel(
                _treeProvider.GetProfileById(_originalSelectedProfile.Model.Id, _tree),
                _profileFavoritesAdapter,
                New FileSystem()
            )
        End If
    End Sub

    Private Sub OnReloadProfileLibraryMessage(obj As ReloadProfileLibraryMessage)
        Reset()
    End Sub

    ''' <summary>
    ''' Clears every selection before Init, so after a reload nothing is highlighted and the view
    ''' shows the root.
    ''' </summary>
    Public Sub Reset()
        _tree = Nothing
        _selectedProfile = Nothing
        _selectedFolder = Nothing
        _originalSelectedProfile = Nothing
        Init()
    End Sub

    Public Sub Init()
        If _tree IsNot Nothing Then Return

        _tree = _treeProvider.LoadTree(_fileSystem)
        _root = New ProfileTreeFolderEntry("root", String.Empty, 0)
        _root.AddChildren(_tree.Entries)
        ' Init ends on the root whenever it loads. A following ShowProfileById navigation
        ' overrides it, because navigations queued from a non-UI thread run in order.
        NavigateTo(_root)
    End Sub

    Private Sub OnSelectItemCommand(item As ViewModelBase)
        ' Folder and category items navigate; a profile item only becomes the selection, without
        ' moving.
        If TypeOf item Is ProfileTreeFolderViewModel Then
            NavigateTo(DirectCast(item, ProfileTreeFolderViewModel).Model)
        ElseIf TypeOf item Is ProfileTreeCategoryViewModel Then
            NavigateTo(DirectCast(item, ProfileTreeCategoryViewModel).Model)
        ElseIf TypeOf item Is ProfileTreeProfileViewModel Then
            ' The clicked instance from CurrentEntries becomes the selection directly.
            _selectedProfile = DirectCast(item, ProfileTreeProfileViewModel)
            RaisePropertyChanged("SelectedProfile")
            ApplyCommand.RaiseCanExecuteChanged()
        End If
    End Sub

    Private Sub NavigateTo(item As ProfileTreeFolderEntry)
        ' A category is never shown as the current folder; its parent is shown instead, unless it
        ' has no parent.
        If TypeOf item Is ProfileTreeCategoryEntry AndAlso item.Parent IsNot Nothing Then
            item = item.Parent
        End If

        ' For example, a folder holding two categories and a profile gets a category-folder view
        ' model, while a folder holding only subfolders and profiles gets a plain one.
        If item.Entries.OfType(Of ProfileTreeCategoryEntry)().Any Then
            NavigateTo(New ProfileTreeCategoryFolderViewModel(item))
        Else
            NavigateTo(New ProfileTreeFolderViewModel(item))
        End If
    End Sub

    Private Sub NavigateTo(item As ProfileTreeFolderViewModel)
        ' CheckBeginInvokeOnUI runs the block at once on the UI thread and queues it otherwise, so
        ' callers may return before SelectedFolder changes.
        _dispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                   _selectedFolder = item
                                                   RaisePropertyChanged("SelectedFolder")
                                                   RaisePropertyChanged("IsRootLayerVisible")
                                                   ' Both commands are requeried because CanGoBack
                                                   ' depends on _selectedFolder.
                                                   GoBackCommand.RaiseCanExecuteChanged()
                                                   GoToRootCommand.RaiseCanExecuteChanged()
                                                   ' Entries are rebuilt before the selection update so
                                                   ' that UpdateSelectedEntry searches the new list.
                                                   UpdateCurrentEntries()
                                                   UpdateSelectedEntry()
                                               End Sub)
    End Sub

    Private Function CanGoBack() As Boolean
        ' False before the first navigation and for any folder without a parent.
        If _selectedFolder?.Model.Parent IsNot Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub OnGoBackCommand()
        ' The parent goes through the entry overload, so a category parent is redirected to its
        ' own parent.
        NavigateTo(_selectedFolder.Model.Parent)
    End Sub

    Private Sub UpdateCurrentEntries()
        _currentEntries = New List(Of ViewModelBase)

        For Each entry As ProfileTreeEntryBase In _selectedFolder.Model.Entries
            ' ProfileTreeCategoryEntry is tested before ProfileTreeFolderEntry because a category
            ' entry is also a folder entry; the reverse order would show categories as plain
            ' folders. Entries of any other type are skipped.
            If TypeOf entry Is ProfileTreeCategoryEntry Then
                _currentEntries.Add(New ProfileTreeCategoryViewModel(
                                    DirectCast(entry, ProfileTreeCategoryEntry),
                                    _profileFavoritesAdapter,
                                    New FileSystem()
                ))
            ElseIf TypeOf entry Is ProfileTreeFolderEntry Then
                ' Folder view models get only the entry, with no favorites adapter or file system.
                _currentEntries.Add(New ProfileTreeFolderViewModel(DirectCast(entry, ProfileTreeFolderEntry)))
            ElseIf TypeOf entry Is ProfileTreeProfileEntry Then
                _currentEntries.Add(
                    New ProfileTreeProfileViewModel(
                        DirectCast(entry, ProfileTreeProfileEntry),
                        _profileFavoritesAdapter,
                        New FileSystem()
                    )
                )
            End If
        Next

        RaisePropertyChanged("CurrentEntries")
        RaisePropertyChanged("IsCurrentEntriesListEmpty")
    End Sub

    Private Sub UpdateSelectedEntry()
        ' Cleared first so that a folder with no matching entry ends up with no highlight.
        SelectedItem = Nothing

        If _selectedProfile Is Nothing Then
            Return
        End If

        ' The loop continues after a match, so when several items match, the last one wins.
        For Each item As ViewModelBase In _currentEntries
            UpdateSelectedItemIfViewModelMatches(item)
        Next
    End Sub

    Private Sub UpdateSelectedItemIfViewModelMatches(item As ViewModelBase)
        Dim categoryViewModel As ProfileTreeCategoryViewModel

        If TypeOf item Is ProfileTreeProfileViewModel Then
            ' Compared by Id rather than by reference, because ShowProfileById and the language
            ' change create separate view model instances.
            If DirectCast(item, ProfileTreeProfileViewModel).Model.Id = _selectedProfile.Model.Id Then
                SelectedItem = item
                Return
            End If
        ElseIf TypeOf item Is ProfileTreeFolderViewModel Then
            ' A folder is highlighted when it is, or contains, the selected profile's entry, which
            ' marks the path down to that profile.
            If DirectCast(item, ProfileTreeFolderViewModel).Model.IsEqualToOrContainsEntry(_selectedProfile.Model) Then
                SelectedItem = item
                Return
            End If
        ElseIf TypeOf item Is ProfileTreeCategoryViewModel Then
            categoryViewModel = DirectCast(item, ProfileTreeCategoryViewModel)
            ' Recurses into the category's child view models, so a match inside a category sets
            ' SelectedItem to that child rather than to the category.
            For Each item1 As ViewModelBase In categoryViewModel.Entries
                UpdateSelectedItemIfViewModelMatches(item1)
            Next
        End If
    End Sub
End Class
