' Holds the ordered viewing profiles as a bindable collection, and the UI can add, delete and
' reorder them. Instances come from LoadFromProfileStore or the public constructor, which copy the
' profiles in and keep the store for later saves. Each edit command changes the collection, then
' calls UpdateVisualStates to refresh the edit flag and the move-command states, and then writes
' the whole collection back through the store. The private constructor builds the four commands
' and subscribes to the disable-edit message. That message turns editing off and asks for a save
' through another message instead of saving directly.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Threading
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Talbelia.AccuGold.ViewModel.Messages
Imports System.Threading.Tasks
Imports Talbelia.AccuGold.ViewModel.My.Resources


Namespace ViewModels.MeasurementViewModels.Main

    <CollectionDataContract(Name:="ViewingProfileCollection", [Namespace]:="http://ns.obdedex.de/MMF/", IsReference:=True)>
    Public Class ViewingProfileCollectionViewModel
        Inherits ViewingProfileCollection

        Private ReadOnly _profileStore As ViewModel.Helpers.IStoreProfiles


        Public Property IsEditEnabled As Boolean
        Get
            Return _isEditEnabled
        End Get
        Set(ByVal value As Boolean)
            _isEditEnabled = value
            ' Turning editing on or off also shows or hides the add command.
            AddNewCustomProfileUICommand.IsVisible = IsEditEnabled
            RaisePropertyChangedEvent("IsEditEnabled")
        End Set
        End Property
		Private _isEditEnabled As Boolean

        Public ReadOnly Property AutoProfile As AutoProfile
        Get
            ' Only an exact AutoProfile type matches, so subclasses are ignored; the result is
            ' Nothing when the collection holds none.
            Return DirectCast(Me.FirstOrDefault(Function(p) p.[GetType]() Is GetType(AutoProfile)), AutoProfile)
        End Get
        End Property

        #Region " Commands "


        Public ReadOnly Property AddNewCustomProfileUICommand As UICommand
        Get
            Return _addNewCustomProfileUICommand
        End Get
        End Property
        Private ReadOnly _addNewCustomProfileUICommand As UICommand

        Public ReadOnly Property DeleteProfileUICommand As UICommand(Of Tuple(Of ViewingProfile, ListBox))
        Get
            Return _deleteProfileUICommand
        End Get
        End Property
        Private ReadOnly _deleteProfileUICommand As UICommand(Of Tuple(Of ViewingProfile, ListBox))

        Public ReadOnly Property MoveDownUICommand As UICommand(Of ViewingProfile)
        Get
            Return _moveDownUICommand
        End Get
        End Property
        Private ReadOnly _moveDownUICommand As UICommand(Of ViewingProfile)

        Public ReadOnly Property MoveUpUICommand As UICommand(Of ViewingProfile)
        Get
            Return _moveUpUICommand
        End Get
        End Property
        Private ReadOnly _moveUpUICommand As UICommand(Of ViewingProfile)

        #End Region


        Public Shared Function LoadFromProfileStore(profileStore As ViewModel.Helpers.IStoreProfiles) As ViewingProfileCollectionViewModel
            If profileStore Is Nothing Then Throw New ArgumentNullException("profileStore")
            ' The store returns the saved profiles merged with the predefined ones, and these are
            ' copied into a new instance.
            Dim profiles As ViewingProfileCollection = profileStore.LoadAndMergeWithPredefined()
            Return New ViewingProfileCollectionViewModel(profiles, profileStore)
        End Function

        Public Sub New(profiles As ViewingProfileCollection, profileStore As ViewModel.Helpers.IStoreProfiles)
            ' The private constructor runs first so the commands already exist before any profile
            ' is added; the store is not null-checked here.
            Me.New()
            _profileStore = profileStore
            For Each p As ViewingProfile In profiles
                Me.Add(p)
            Next
        End Sub

        Private Sub New()
            ' The edit flag is still its default False at this point, so the add command starts in
            ' the same state the IsEditEnabled setter later writes to IsVisible.
            _addNewCustomProfileUICommand = New UICommand(New RelayCommand(AddressOf OnAddNewCustomProfileCommand), "", ViewModelResources.CommandTooltipProfilesListAdd, IsEditEnabled)
            _deleteProfileUICommand = New UICommand(Of Tuple(Of ViewingProfile, ListBox))(New RelayCommand(Of Tuple(Of ViewingProfile, ListBox))(AddressOf OnDeleteProfileCommand), "", ViewModelResources.CommandTooltipProfilesListDelete, True)
            ' Only the two move commands get can-execute predicates; add and delete are always
            ' executable.
            _moveDownUICommand = New UICommand(Of ViewingProfile)(New RelayCommand(Of ViewingProfile)(AddressOf OnMoveDownCommand, AddressOf CanMoveDownCommand), "", ViewModelResources.CommandTooltipProfilesListMoveDown, True)
            _moveUpUICommand = New UICommand(Of ViewingProfile)(New RelayCommand(Of ViewingProfile)(AddressOf OnMoveUpCommand, AddressOf CanMoveUpCommand), "", ViewModelResources.CommandTooltipProfilesListMoveUp, True)

            Messenger.Default.Register(Of DisableProfileEditMessage)(Me, AddressOf OnDisableProfileEdit)
        End Sub

        Protected Sub OnAddNewCustomProfileCommand()
            Dim newCustomProfile As CustomProfile = _profileStore.CreateNewCustomProfile()
            ' The name is adjusted before the profile is added, so the new profile's own name is
            ' not counted in the duplicate check.
            AdjustName(newCustomProfile)
            MyBase.Add(newCustomProfile)

            UpdateVisualStates()
            SaveProfiles()
        End Sub

        Public Sub SaveProfiles()
            _profileStore.SaveProfiles(Me)
        End Sub

        Protected Sub OnToggleEditCommand(isChecked As Boolean)
            IsEditEnabled = isChecked
        End Sub


        Private Sub OnDisableProfileEdit(msg As DisableProfileEditMessage)
            IsEditEnabled = False
            ' Editing is switched off before the save request is broadcast.
            Messenger.Default.Send(New SaveProfilesMessage())
        End Sub

        Protected Sub OnDeleteProfileCommand(parameters As Tuple(Of ViewingProfile, ListBox))
            ' A null tuple throws, but a null profile or list box makes the method return without
            ' any change.
            If parameters Is Nothing Then Throw New ArgumentNullException("parameters")
            Dim profileToDelete As ViewingProfile = parameters.Item1
            Dim listBox As ListBox = parameters.Item2

            If Not ParametersAreSet(profileToDelete, listBox) Then Exit Sub
            ' The selection is moved before Remove, so the neighbour index is computed while the
            ' deleted item is still in the list.
            HandleProfileToDeleteIsSelectedProfile(profileToDelete, listBox)
            MyBase.Remove(profileToDelete)

            UpdateVisualStates()
            SaveProfiles()
        End Sub

        Private Sub HandleProfileToDeleteIsSelectedProfile(profileToDelete As ViewingProfile, listBox As ListBox)

            If profileToDelete.Equals(listBox.SelectedItem) Then
                Dim newIndex As Integer = MyBase.IndexOf(DirectCast(listBox.SelectedItem, ViewingProfile))

                ' With 3 items, deleting the selected last one (index 2) gives 3 > 2, so index 1
                ' (the previous item) is chosen. Deleting index 0 chooses index 1. With a single
                ' item the result is -1, which the range check below turns into no selection.
                If newIndex + 1 > MyBase.Count - 1 Then
                    newIndex = newIndex - 1
                Else
                    newIndex = newIndex + 1
                End If

                'handle situation of deleting the last item
                If newIndex < Me.Items.Count AndAlso newIndex >= 0 Then
                    listBox.SelectedItem = Items(newIndex)
                Else
                    listBox.SelectedItem = Nothing
                End If

            End If
        End Sub

        Private Shared Function ParametersAreSet(profileToDelete As ViewingProfile, listBox As ListBox) As Boolean
            Return (profileToDelete IsNot Nothing) AndAlso (listBox IsNot Nothing)
        End Function

        Protected Sub OnMoveUpCommand(profile As ViewingProfile)
            Dim index = MyBase.IndexOf(profile)
            ' Throws when the profile is first (index 0) or not found (index -1, which is not
            ' greater than 0).
            If Not CanMoveUp(index) Then Throw New InvalidOperationException("Item is already at the first position. Cannot be moved up.")

            MyBase.Move(index, index - 1)

            UpdateVisualStates()
            SaveProfiles()
        End Sub

        Protected Sub OnMoveDownCommand(profile As ViewingProfile)
            Dim index As Integer = MyBase.IndexOf(profile)
            ' An Integer argument resolves to the private index overload, not the profile
            ' predicate.
            If Not CanMoveDownCommand(index) Then Throw New InvalidOperationException("Item is already at the last position. Cannot be moved down.")

            MyBase.Move(index, index + 1)

            UpdateVisualStates()
            SaveProfiles()
        End Sub

        ''' <summary>
        ''' Returns at once: the work runs on a thread-pool task, so SaveProfiles in the callers
        ''' runs before the delay ends. PropertyChanged is raised from that background thread, and
        ''' the command refresh is dispatched to the UI thread.
        ''' </summary>
        Protected Overridable Sub UpdateVisualStates()
            'The sleep is used to wait until the checked state changes in the UI took effect.
            'Otherwise the collectionChanged-event may not be raised
            Task.Run(Sub()
                         Thread.Sleep(55)
                         RaisePropertyChangedEvent("IsEditEnabled")
                         UIDispatcherLocator.DispatchOrNotAsync(AddressOf UpdateCanCommands, DispatcherPriority.Normal)
                     End Sub)
        End Sub

        Private Sub UpdateCanCommands()
            ' Raising CanExecuteChanged makes bound buttons re-query the predicates, so, for
            ' example, the up button of a profile just moved to the top becomes disabled.
            MoveUpUICommand.CommandWithParameters.RaiseCanExecuteChanged()
            MoveDownUICommand.CommandWithParameters.RaiseCanExecuteChanged()
        End Sub

        ''' <summary>
        ''' This profile overload is the move-down predicate the RelayCommand calls with the bound
        ''' item.
        ''' </summary>
        Protected Function CanMoveDownCommand(profile As ViewingProfile) As Boolean
            Dim index = MyBase.IndexOf(profile)
            Return CanMoveDownCommand(index)
        End Function

        Private Function CanMoveDownCommand(index As Integer) As Boolean
            ' With 4 items, index 3 gives 3 < 3, which is False, so the last item cannot move
            ' down.
            Return index < MyBase.Count - 1
        End Function

        Protected Function CanMoveUpCommand(profile As ViewingProfile) As Boolean
            Dim index = MyBase.IndexOf(profile)
            Return CanMoveUp(index)
        End Function

        Private Shared Function CanMoveUp(index As Integer) As Boolean
            ' Index 0 (first) and -1 (not found) both return False.
            Return index > 0
        End Function

        ''' <summary>
        ''' Always appends a number, even when the base name is free. For a base name X where "X 1"
        ''' and "X 2" exist, the result is "X 3". The loop ends because only a finite number of
        ''' names can collide.
        ''' </summary>
        Private Sub AdjustName(p As CustomProfile)
            Dim newName As String = p.Name
            Dim index As Integer = 1
            While True
                Dim tempIndex = index
                ' Count() runs right away, so the lambda reads this iteration's number.
                Dim duplicate As Integer = MyBase.Items.Where(Function(i) i.Name = (newName + " " + tempIndex.ToString())).Count()

                If duplicate = 0 Then
                    p.Name = newName + " " + tempIndex.ToString()
                    Exit While
                End If
                index = index + 1
            End While
        End Sub

        Private Sub RaisePropertyChangedEvent(propertyName As String)
            ' Routes through the base collection's OnPropertyChanged so the bindings on this
            ' collection see the change.
            OnPropertyChanged(New PropertyChangedEventArgs(propertyName))
        End Sub

        Private Shared ReadOnly Log As New Obdedex.LogWrapper.Logger
    End Class
End Namespace
