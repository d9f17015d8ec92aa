' Wraps a ViewingProfileCollection as a view model: it loads profiles through a ProfileSerializer,
' exposes UICommands that add, delete and reorder profiles and toggle edit mode, and saves the
' collection back through the serializer. A failed load logs a warning, copies the profile file to
' a GUID-named backup, posts a failure toast on the default Messenger and continues with an empty
' collection. Every command that changes the list ends with UpdateVisualStates, which later
' refreshes IsEditEnabled and the move commands' CanExecute state from a background task. The
' private constructor builds all the commands, so the public constructor chains to it before
' copying profiles in.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Threading
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports GalaSoft.MvvmLight.Command
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Talbelia.AccuGold.ViewModel.Shell
''' <summary>
''' IsReference:=True makes the serializer keep this collection's object identity in the written
''' data, and Name and Namespace fix the contract name it reads and writes, independent of the class
''' name.
''' </summary>
<CollectionDataContract(Name:="ViewingProfileCollection", Namespace:="http://ns.obdedex.de/MMF/", IsReference:=True)>
Public Class ViewingProfileCollectionViewModel
	Inherits ViewingProfileCollection
	''' <summary>
	''' One logger shared by all instances and by the shared load and backup helpers.
	''' </summary>
	Private Shared ReadOnly Log As Logger = New Logger
	Public Const IsEditEnabledPN = "IsEditEnabled"
	Public Const ItemsPN = "Items"
	Private _isEditEnabled As [Boolean]
	''' <summary>
	''' The setter is protected, so outside code changes edit mode only through ToggleEditUICommand;
	''' every set raises change notification, even when the value is unchanged.
	''' </summary>
	Public Property IsEditEnabled As [Boolean]
		Get
			Return Me._isEditEnabled
		End Get
		Protected Set(ByVal value As [Boolean])
			Me._isEditEnabled = value
			Me.RaisePropertyChangedEvent(IsEditEnabledPN)
		End Set
	End Property
	Private ReadOnly _addNewCustomProfileUICommand As UICommand
	Public ReadOnly Property AddNewCustomProfileUICommand As UICommand
		Get
			Return Me._addNewCustomProfileUICommand
		End Get
	End Property
	Private ReadOnly _toggleEditUICommand As UICommand(Of [Boolean])
	Public ReadOnly Property ToggleEditUICommand As UICommand(Of [Boolean])
		Get
			Return Me._toggleEditUICommand
		End Get
	End Property
	''' <summary>
	''' The ComboBox travels with the profile so that deletion can move that box's selection off the
	''' removed item first.
	''' </summary>
	Private ReadOnly _deleteProfileUICommand As UICommand(Of Tuple(Of ViewingProfile, ComboBox))
	Public ReadOnly Property DeleteProfileUICommand As UICommand(Of Tuple(Of ViewingProfile, ComboBox))
		Get
			Return Me._deleteProfileUICommand
		End Get
	End Property
	Private ReadOnly _moveDownUICommand As UICommand(Of ViewingProfile)
	Public ReadOnly Property MoveDownUICommand As UICommand(Of ViewingProfile)
		Get
			Return Me._moveDownUICommand
		End Get
	End Property
	Private ReadOnly _moveUpUICommand As UICommand(Of ViewingProfile)
	Public ReadOnly Property MoveUpUICommand As UICommand(Of ViewingProfile)
		Get
			Return Me._moveUpUICommand
		End Get
	End Property
	''' <summary>
	''' Source of new custom profiles; it is protected and settable, so a subclass can supply
	''' another generator.
	''' </summary>
	Protected Property ProfileDefinitionGenerator As Devices.CommonTypes.ProfileDefinitionGenerator = New Devices.CommonTypes.ProfileDefinitionGenerator
	Public Shared Function LoadProfiles() As ViewingProfileCollectionViewModel
		Return LoadProfiles(New ProfileSerializer)
	End Function
	''' <summary>
	''' Never throws for an unreadable store, because TryGetSavedProfiles turns any deserialization
	''' failure into an empty collection.
	''' </summary>
	Public Shared Function LoadProfiles(ByVal serializer As ProfileSerializer) As ViewingProfileCollectionViewModel
		Dim savedProfiles As ViewingProfileCollection = TryGetSavedProfiles(serializer)
		Return New ViewingProfileCollectionViewModel(savedProfiles)
	End Function
	''' <summary>
	''' Loads profiles and overrides customer profiles with predefined profiles
	''' </summary>
	''' <returns></returns>
	Public Shared Function LoadProfilesAndMergeWithPredefined() As ViewingProfileCollectionViewModel
		Dim savedProfiles As ViewingProfileCollectionViewModel = LoadProfiles(New ProfileSerializer)
		' The result of MergeProfiles is cast back to ViewingProfileCollectionViewModel, so it
		' must be that type at run time or an InvalidCastException is thrown.
		savedProfiles = DirectCast(New Devices.CommonTypes.ProfileDefinitionGenerator().MergeProfiles(DirectCast(savedProfiles, ViewingProfileCollection)), ViewingProfileCollectionViewModel)
		' The merged list is copied into a fresh view model, which gets its own commands and edit
		' state.
		Return New ViewingProfileCollectionViewModel(savedProfiles)
	End Function
	Public Sub New(ByVal profiles As ViewingProfileCollection)
		' Chaining first creates the commands; profiles are then added with MyBase.Add, which does
		' not go through UpdateVisualStates.
		Me.New()
		For Each p In profiles
			MyBase.Add(p)
		Next
	End Sub
	Private Sub New()
		' The fourth argument gets IsEditEnabled, which is still False at this point;
		' OnToggleEditCommand later sets this command's IsVisible from the same flag.
		Me._addNewCustomProfileUICommand = New UICommand(New RelayCommand(AddressOf OnAddNewCustomProfileCommand), "", My.Resources.ViewModelResources.CommandTooltipProfilesListAdd, Me.IsEditEnabled)
		Me._toggleEditUICommand = New UICommand(Of [Boolean])(New RelayCommand(Of [Boolean])(AddressOf OnToggleEditCommand), "", My.Resources.ViewModelResources.CommandTooltipProfilesListEdit, True)
		Me._deleteProfileUICommand = New UICommand(Of Tuple(Of ViewingProfile, ComboBox))(New RelayCommand(Of Tuple(Of ViewingProfile, ComboBox))(AddressOf OnDeleteProfileCommand), "", My.Resources.ViewModelResources.CommandTooltipProfilesListDelete, True)
		' Only the move commands get CanExecute predicates, so only their buttons can disable at
		' the ends of the list.
		Me._moveDownUICommand = New UICommand(Of ViewingProfile)(New RelayCommand(Of ViewingProfile)(AddressOf OnMoveDownCommand, AddressOf CanMoveDownCommand), "", My.Resources.ViewModelResources.CommandTooltipProfilesListMoveDown, True)
		Me._moveUpUICommand = New UICommand(Of ViewingProfile)(New RelayCommand(Of ViewingProfile)(AddressOf OnMoveUpCommand, AddressOf CanMoveUpCommand), "", My.Resources.ViewModelResources.CommandTooltipProfilesListMoveUp, True)
	End Sub
	Protected Sub OnAddNewCustomProfileCommand()
		Dim p As CustomProfile = Me.ProfileDefinitionGenerator.CreateNewCustomProfile()
		' Naming happens before Add, so the new profile is not yet among the names that AdjustName
		' compares against.
		Me.AdjustName(p)
		MyBase.Add(p)
		Me.UpdateVisualStates()
	End Sub
	Protected Sub OnToggleEditCommand(ByVal isChecked As [Boolean])
		Me.IsEditEnabled = isChecked
		Me.AddNewCustomProfileUICommand.IsVisible = Me.IsEditEnabled
	End Sub
	Protected Sub OnDeleteProfileCommand(ByVal parameters As Tuple(Of ViewingProfile, ComboBox))
		Dim profileToDelete As ViewingProfile = parameters.Item1
		Dim comboBox As ComboBox = parameters.Item2
		If ParametersAreSet(profileToDelete, comboBox) Then
			' The selection is moved before Remove, so the neighbour index is computed on the list
			' that still contains the deleted profile.
			Me.HandleProfileToDeleteIsSelectedProfile(profileToDelete, comboBox)
			MyBase.Remove(profileToDelete)
			Me.UpdateVisualStates()
		End If
	End Sub
	Private Sub HandleProfileToDeleteIsSelectedProfile(ByVal profileToDelete As ViewingProfile, ByVal comboBox As ComboBox)
		If Equals(profileToDelete, comboBox.SelectedItem) Then
			Dim indexOfSelectedProfile As Integer = MyBase.IndexOf(DirectCast(comboBox.SelectedItem, ViewingProfile))
			' With Count 3, deleting index 2 gives 3 > 2, so the previous item at 1 is selected;
			' deleting index 0 selects the next item at 1. With Count 1, index 0 becomes -1, which
			' fails the range check and clears the selection.
			If indexOfSelectedProfile + 1 > MyBase.Count - 1 Then
				indexOfSelectedProfile -= 1
			Else
				indexOfSelectedProfile += 1
			End If
			If indexOfSelectedProfile < MyBase.Count AndAlso indexOfSelectedProfile >= 0 Then
				comboBox.SelectedItem = MyBase.Items(indexOfSelectedProfile)
			Else
				comboBox.SelectedItem = Nothing
			End If
		End If
	End Sub
	Private Shared Function ParametersAreSet(ByVal profileToDelete As ViewingProfile, ByVal comboBox As ComboBox) As [Boolean]
		Return profileToDelete IsNot Nothing AndAlso comboBox IsNot Nothing
	End Function
	Protected Sub OnMoveUpCommand(ByVal profile As ViewingProfile)
		Dim indexToMoveCurrently As Integer = MyBase.IndexOf(profile)
		' A profile not in the list has index -1 and also fails this check, so it throws as well.
		If Not Me.CanMoveUpCommand(indexToMoveCurrently) Then
			Throw New InvalidOperationException("Item is already at the first position. Cannot be moved up.")
		End If
		Me.Move(indexToMoveCurrently, indexToMoveCurrently - 1)
		Me.UpdateVisualStates()
	End Sub
	Protected Sub OnMoveDownCommand(ByVal profile As ViewingProfile)
		Dim indexToMoveCurrently As Integer = MyBase.IndexOf(profile)
		If Not Me.CanMoveDownCommand(indexToMoveCurrently) Then
			Throw New InvalidOperationException("Item is already at the last position. Cannot be moved down.")
		End If
		Me.Move(indexToMoveCurrently, indexToMoveCurrently + 1)
		Me.UpdateVisualStates()
	End Sub
	Protected Overridable Sub UpdateVisualStates()
		' Runs on a task: after a 55 ms pause it raises IsEditEnabled changed from that task's
		' thread, then hands UpdateCanCommands to the UI dispatcher at Normal priority so the move
		' buttons re-query CanExecute against the changed list.
		Task.Factory.StartNew(Sub()
				Thread.Sleep(55)
				Me.RaisePropertyChangedEvent("IsEditEnabled")
				UIDispatcherLocator.DispatchOrNotAsync(AddressOf Me.UpdateCanCommands, DispatcherPriority.Normal)
			End Sub)
	End Sub
	Private Sub UpdateCanCommands()
		' Only the move commands depend on list position, so only they are told to re-query.
		Me.MoveUpUICommand.CommandWithParameters.RaiseCanExecuteChanged()
		Me.MoveDownUICommand.CommandWithParameters.RaiseCanExecuteChanged()
	End Sub
	Protected Function CanMoveDownCommand(ByVal profile As ViewingProfile) As [Boolean]
		Dim indexToMoveCurrently As Integer = MyBase.IndexOf(profile)
		Return Me.CanMoveDownCommand(indexToMoveCurrently)
	End Function
	Private Function CanMoveDownCommand(ByVal index As Integer) As [Boolean]
		' With Count 3, index 1 gives 1 < 2, which is True; index 2, the last, gives False; an
		' empty list gives False for any index.
		Return index < MyBase.Count - 1
	End Function
	Protected Function CanMoveUpCommand(ByVal profile As ViewingProfile) As [Boolean]
		Return Me.CanMoveUpCommand(MyBase.IndexOf(profile))
	End Function
	Private Shared Function CanMoveUpCommand(ByVal index As Integer) As [Boolean]
		' The first item (index 0) and a profile not in the list (index -1) both give False.
		Return index > 0
	End Function
	''' <summary>
	''' A number is always appended, even when the base name is free: with "Custom" and an existing
	''' "Custom 1", the loop rejects 1 and sets "Custom 2". The loop ends because the collection
	''' holds only finitely many names.
	''' </summary>
	Private Sub AdjustName(ByVal p As CustomProfile)
		Dim oldName = p.Name
		Dim counter = 1
		While True
			Dim possibleName = oldName & " " & counter.ToString()
			If MyBase.Items.Where(Function(i) i.Name = possibleName).Count() = 0 Then
				p.Name = possibleName
				Exit While
			End If
               counter += 1
           End While
	End Sub
	''' <summary>
	''' Saves the state of the view model at the appfolder
	''' </summary>
	''' <remarks></remarks>
	Public Sub SaveProfiles()
		Me.SaveProfiles(New ProfileSerializer)
	End Sub
	Public Sub SaveProfiles(ByVal serializer As ProfileSerializer)
		' The whole collection, in its current order, is handed to the serializer in one call.
		serializer.Serialize(Me)
	End Sub
	Private Shared Function TryGetSavedProfiles(ByVal serializer As ProfileSerializer) As ViewingProfileCollection
		Dim savedProfiles As ViewingProfileCollection
		Try
			savedProfiles = serializer.Deserialize()  'load saved profiles
		Catch e As Exception
			' Any exception type is caught, not only I/O errors; the handler logs, backs up the
			' file and shows a toast before the empty collection is used.
			HandleException(serializer, e)
			'XmlIO exceptions are not supposed to be critcal
			savedProfiles = New ViewingProfileCollection() 'Continue with empty collection, when loading fails
		End Try
		Return savedProfiles
	End Function
	Private Shared Sub HandleException(ByVal serializer As ProfileSerializer, ByVal ex As Exception)
		' Logging comes first, so the failure is recorded even if a later step throws.
		Log.WarnException("Profiles could not be loaded.", ex)
		TryToBackupCorruptProfileFile(serializer)
		' The toast waits for the user to confirm before it closes; its text joins two resource
		' strings with a line break.
		Dim toast = New Toast.ToastFail(My.Resources.ViewModelResources.Model_AddProfiles_ProfilesLoadingError + vbCrLf + My.Resources.ViewModelResources.Model_AddProfiles_CouldNotBeLoaded, Toast.ToastClosingMode.WithUserConfirmation())
		Dim message = New Messages.ShowToastMessage() With {.Toast = toast}
		GalaSoft.MvvmLight.Messaging.Messenger.Default.Send(message)
	End Sub
	Protected Shared Function TryToBackupCorruptProfileFile(ByVal profileSerializer As ProfileSerializer) As String
		' The backup is placed in the same directory as the profile file.
		Dim file = profileSerializer.GetAppDataPath()
		Dim backupName = String.Empty
		Try
			If IO.File.Exists(file) Then
				' A new GUID name keeps earlier backups from being overwritten and keeps the
				' original file extension.
				Dim newBackupName = IO.Path.Combine(IO.Path.GetDirectoryName(file), Guid.NewGuid().ToString() + IO.Path.GetExtension(file))
				IO.File.Copy(file, newBackupName)
				' This is set only after Copy succeeds, so the return value is empty when the file
				' is missing or the copy fails.
				backupName = newBackupName
			End If
		Catch ex As Exception
			' Backup errors are logged and swallowed, so loading still goes on with an empty
			' collection.
			Log.WarnException("Error while backuping profiles file.", ex)
		End Try
		Return backupName
	End Function
	Private Sub RaisePropertyChangedEvent(ByVal propertyName As [String])
		' Routes through the base class's OnPropertyChanged so that bindings see the change.
		Me.OnPropertyChanged(New PropertyChangedEventArgs(propertyName))
	End Sub
End Class
