' Backs a column editor where the user adds, orders and removes grid columns and switches between
' column presets held by a GridProfileContainer. The available columns are built from the
' container's identifier triples, and the active list is filled with those same instances by
' matching the selected preset's triples, so IsActive and DisplayIndex are shared by both lists.
' The four commands edit the active list and keep DisplayIndex contiguous. A show message reloads
' both lists from the container's current preset, and a close message writes the edited setup
' back, switching the container to its custom columns profile when the setup no longer matches the
' preset.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.Devices.AccuGold.Definitions
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging

Namespace ViewModels.Session
	''' <summary>
	''' The two selection setters are exclusive: choosing an item in one list clears the other, so
	''' add works from an available item while remove and move work from an active one.
	''' </summary>
	Public Class ColumnEditorViewModel
		Inherits ViewModelBase

		''' <summary>
		''' Supplies the presets, the full triple list and the custom columns profile, and receives
		''' the chosen preset when the editor closes.
		''' </summary>
		Private ReadOnly _profileContainer As GridProfileContainer

		''' <summary>
		''' Its order is the column order, and each entry's DisplayIndex is its position in this
		''' list.
		''' </summary>
		Private ReadOnly _activeColumns As ObservableCollection(Of ColumnItem)
		''' <summary>
		''' Favourite columns appear twice here, once plainly and once wrapped in a
		''' FavoredColumnItem around the same instance.
		''' </summary>
		Private ReadOnly _availableColumns As ObservableCollection(Of ColumnItem)

		Private ReadOnly _addSelectedColumnCommand As RelayCommand
		Private ReadOnly _removeSelectedColumnCommand As RelayCommand
		Private ReadOnly _moveSelectedColumnUpCommand As RelayCommand
		Private ReadOnly _moveSelectedColumnDownCommand As RelayCommand
		Private _selectedActiveColumn As ColumnItem
		Private _selectedAvailableColumn As ColumnItem
		Private _selectedColumnPreset As ViewingProfile

		''' <summary>
		''' Item types whose columns also get a FavoredColumnItem entry in the available list.
		''' </summary>
		Private Shared _favoritesGroup As New List(Of ItemType) From
		{
			ItemTypes.Duration,
			ItemTypes.StartTime,
			ItemTypes.PulseCount,
			ItemTypes.Dose,
			ItemTypes.DoseRate,
			ItemTypes.KiloVoltPeak,
			ItemTypes.HVL,
			ItemTypes.Filtration
		}

		Public ReadOnly Property ActiveColumns As ObservableCollection(Of ColumnItem)
			Get
				Return _activeColumns
			End Get
		End Property

		Public ReadOnly Property AvailableColumns As ObservableCollection(Of ColumnItem)
			Get
				Return _availableColumns
			End Get
		End Property

		Public Property SelectedActiveColumn As ColumnItem
			Get
				Return _selectedActiveColumn
			End Get
			Set(value As ColumnItem)
				_selectedActiveColumn = value
				RaisePropertyChanged("SelectedActiveColumn")

				' Only a non-null value clears the other selection, which also ends the mutual
				' calls: the cleared setter receives Nothing and touches nothing further.
				If value IsNot Nothing Then
					SelectedAvailableColumn = Nothing
				End If
			End Set
		End Property

		Public Property SelectedAvailableColumn As ColumnItem
			Get
				Return _selectedAvailableColumn
			End Get
			Set(value As ColumnItem)
				_selectedAvailableColumn = value
				RaisePropertyChanged("SelectedAvailableColumn")

				If value IsNot Nothing Then
					SelectedActiveColumn = Nothing
				End If
			End Set
		End Property

		Public ReadOnly Property AddSelectedColumnCommand As RelayCommand
			Get
				Return _addSelectedColumnCommand
			End Get
		End Property

		Public ReadOnly Property RemoveSelectedColumnCommand As RelayCommand
			Get
				Return _removeSelectedColumnCommand
			End Get
		End Property

		Public ReadOnly Property MoveSelectedColumnUpCommand As RelayCommand
			Get
				Return _moveSelectedColumnUpCommand
			End Get
		End Property

		Public ReadOnly Property MoveSelectedColumnDownCommand As RelayCommand
			Get
				Return _moveSelectedColumnDownCommand
			End Get
		End Property

		Public ReadOnly Property ColumnPresets As ObservableCollection(Of ViewingProfile)
			Get
				Return _profileContainer.ColumnPresets
			End Get
		End Property

		Public Property SelectedColumnPreset As ViewingProfile
			Get
				Return _selectedColumnPreset
			End Get
			Set(value As ViewingProfile)
				' Edits are saved into the outgoing preset before the field is replaced; the first
				' assignment has no outgoing preset to save.
				If _selectedColumnPreset IsNot Nothing Then
					SaveChangesToTheCurrentProfile()
				End If

				_selectedColumnPreset = value
				RebuildActiveColumns()
			End Set
		End Property

		Public Sub New(profileContainer As GridProfileContainer, messenger As IMessenger)
			MyBase.New(messenger)

			If profileContainer Is Nothing Then
				Throw New ArgumentNullException(NameOf(profileContainer))
			Else
				_profileContainer = profileContainer
				_selectedColumnPreset = _profileContainer.SelectedColumnPreset
				' Must be filled before the active list, because FilterAvailableColumnsFor looks
				' items up in this collection.
				_availableColumns = New ObservableCollection(Of ColumnItem)(ConvertToColumnItems(_profileContainer.AllAvailableColumnsTriples))

				_activeColumns = New ObservableCollection(Of ColumnItem)(FilterAvailableColumnsFor(_profileContainer.SelectedColumnPreset.Items))
				SyncAvailableColumns()

				' Assigned to the field directly, so no change notification is raised during
				' construction.
				_selectedActiveColumn = _activeColumns.FirstOrDefault()

				_addSelectedColumnCommand = New TrackingRelayCommand(AddressOf OnAddSelectedColumn, AddressOf CanAddSelectedColumn, "ColumnEditorViewModel", "AddSelectedColumn")
				_removeSelectedColumnCommand = New TrackingRelayCommand(AddressOf OnRemoveSelectedColumn, AddressOf CanRemoveSelectedColumn, "ColumnEditorViewModel", "RemoveSelectedColumn")

				_moveSelectedColumnUpCommand = New TrackingRelayCommand(AddressOf OnMoveSelectedColumnUp, AddressOf CanMoveSelectedColumnUp, "ColumnEditorViewModel", "MoveSelectedColumnUp")
				_moveSelectedColumnDownCommand = New TrackingRelayCommand(AddressOf OnMoveSelectedColumnDown, AddressOf CanMoveSelectedColumnDown, "ColumnEditorViewModel", "MoveSelectedColumnDown")

				' Show and close messages drive the reload and write-back, so this instance stays
				' registered for its lifetime.
				MessengerInstance.Register(Of ShowColumnEditorMessage)(Me, AddressOf OnSowColumnEditorMessage)
				MessengerInstance.Register(Of CloseColumnEditorMessage)(Me, AddressOf OnCloseColumnEditorMessage)
				AddHandler _activeColumns.CollectionChanged, AddressOf OnActiveColumnsChanged
			End If
		End Sub

		Private Sub OnActiveColumnsChanged(sender As Object, e As Collections.Specialized.NotifyCollectionChangedEventArgs)
		End Sub

		''' <summary>
		''' Only a CustomProfile is rewritten in place; a changed setup on any other preset is
		''' written back only on close.
		''' </summary>
		Private Sub SaveChangesToTheCurrentProfile()
			If TypeOf _selectedColumnPreset Is CustomProfile Then
				Dim columns = New List(Of ListViewColumnHeader)

				For Each item In _activeColumns
					columns.Add(item.ConvertToColumnHeader())
				Next

				If HasColumnSetupChanged(columns, _selectedColumnPreset) Then
					Dim updatedCustomProfile = GridProfileContainer.BuildProfileFromCurrentColumnSetup(columns)
					' Items are rebuilt through BuildProfileFromCurrentColumnSetup, the same form
					' HasColumnSetupChanged compares against.
					DirectCast(_selectedColumnPreset, CustomProfile).ResetItems(updatedCustomProfile.Items)
				End If
			End If
		End Sub

		Private Sub OnMoveSelectedColumnUp()
			If Not CanMoveSelectedColumnUp() Then
				Exit Sub
			End If

			Dim selectedItem = _selectedActiveColumn
			Dim selectedItemIndex = _activeColumns.IndexOf(selectedItem)

			Dim newIndex = selectedItemIndex - 1
			Dim oldIndex = selectedItemIndex + 1

			' Inserting first shifts the original down one slot. For [A,B,C] with B selected:
			' insert at 0 gives [B,A,B,C], then removing index 2 gives [B,A,C].
			_activeColumns.Insert(newIndex, selectedItem)
			_activeColumns.RemoveAt(oldIndex)

			UpdateDisplayIndices()
			SelectedActiveColumn = selectedItem
		End Sub

		Private Function CanMoveSelectedColumnUp() As Boolean
			If _selectedActiveColumn Is Nothing Then
				Return False
			End If

			Return _activeColumns.IndexOf(_selectedActiveColumn) > 0
		End Function

		Private Sub OnMoveSelectedColumnDown()
			If Not CanMoveSelectedColumnDown() Then
				Exit Sub
			End If

			Dim selectedItem = _selectedActiveColumn
			Dim oldPosition = _activeColumns.IndexOf(selectedItem)
			' Inserting two slots ahead keeps the original's index unchanged. For [A,B,C] with B
			' at 1: insert at 3 gives [A,B,C,B], then removing index 1 gives [A,C,B].
			Dim targetPosition = oldPosition + 2

			_activeColumns.Insert(targetPosition, selectedItem)
			_activeColumns.RemoveAt(oldPosition)

			UpdateDisplayIndices()
			SelectedActiveColumn = selectedItem
		End Sub

		Private Function CanMoveSelectedColumnDown() As Boolean
			If _selectedActiveColumn Is Nothing Then
				Return False
			End If

			' With three items only indices 0 and 1 can move down.
			Return _activeColumns.IndexOf(_selectedActiveColumn) < _activeColumns.Count - 1
		End Function

		Private Sub SyncAvailableColumns()
			' Only sets flags to True; items left out of the active list keep the IsActive they
			' already had.
			For Each item In _activeColumns
				item.IsActive = True
			Next
		End Sub

		Private Sub OnCloseColumnEditorMessage(obj As CloseColumnEditorMessage)
			' Collect all changes no matter of the type of the current profile.
			' This is to cover the case of turning a preset into a custom profile naturally 
			' (by simply adding a new column to a preset profile).
			Dim currentSetup = New List(Of ListViewColumnHeader)

			For Each item In _activeColumns
				currentSetup.Add(item.ConvertToColumnHeader)
			Next

			' When composing the workspace, the current column preset might be changed. As an example
			' the group is first selected and then the Column Editor is selected by Ctrl+Home. While
			' the Column Editor is active, the preset can be changed. Then Ctrl+Home is pressed again 
			' which returns back to the "Files" workspace. However, the _selectedColumnPreset already
			' references the new preset.
			If _selectedColumnPreset IsNot _profileContainer.SelectedColumnPreset Then
				' Pushes the editor's preset to the container first, so the comparison below runs
				' against the preset the user last chose.
				_profileContainer.SelectedColumnPreset = _selectedColumnPreset
			End If

			If HasColumnSetupChanged(currentSetup, _profileContainer.SelectedColumnPreset) Then
				' Switch to the CustomColumnsProfile.
				_profileContainer.SelectedColumnPreset = _profileContainer.CustomColumnsProfile
				_selectedColumnPreset = _profileContainer.SelectedColumnPreset
				RaisePropertyChanged(NameOf(SelectedColumnPreset))

				' Modify CustomColumnsProfile.
				_profileContainer.PersistChangesToCustomProfile(currentSetup)

				' The container's selection is assigned the custom profile again once
				' PersistChangesToCustomProfile has run.
				_profileContainer.SelectedColumnPreset = _profileContainer.CustomColumnsProfile
			End If
		End Sub

		Private Shared Function HasColumnSetupChanged(
				columns As IEnumerable(Of ListViewColumnHeader),
				profile As ViewingProfile
		) As Boolean
			' Both sides are compared as profile items, so the grid setup is first passed through
			' the same builder that produces saved custom profiles.
			Dim columnsInGrid = GridProfileContainer.BuildProfileFromCurrentColumnSetup(columns).Items
			Dim columnsInProfile = profile.Items

			If columnsInGrid.Count <> columnsInProfile.Count Then
				Return True
			Else
				For i = 0 To columnsInProfile.Count - 1
					' Order counts: [Dose, Duration] against [Duration, Dose] has equal counts but
					' differs at index 0, so it reports a change.
					If Not columnsInGrid(i).Equals(columnsInProfile(i)) Then
						Return True
					End If
				Next

				Return False
			End If
		End Function

		Private Sub OnSowColumnEditorMessage(obj As ShowColumnEditorMessage)
			' Keep the selected column preset reference up to date.
			_selectedColumnPreset = _profileContainer.SelectedColumnPreset
			RebuildActiveColumns()
		End Sub

		Private Sub RebuildActiveColumns()
			' The handler is detached while both lists are cleared and refilled and attached again
			' at the end.
			RemoveHandler _activeColumns.CollectionChanged, AddressOf OnActiveColumnsChanged
			_activeColumns.Clear()
			_availableColumns.Clear()

			' Build list of all available columns for any current preset.
			Dim allAvailableColumns = ConvertToColumnItems(_profileContainer.AllAvailableColumnsTriples)

			' Each rebuild creates fresh ColumnItem instances, so references to items from before
			' the rebuild no longer match anything in either list.
			For Each item In allAvailableColumns.OrderBy(Function(x) x.GroupOrder).ToList
				_availableColumns.Add(item)
			Next

			' Build list of active columns.
			Dim activeColumns = FilterAvailableColumnsFor(_selectedColumnPreset.Items)

			For Each item In activeColumns
				_activeColumns.Add(item)
			Next

			SyncAvailableColumns()
			AddHandler _activeColumns.CollectionChanged, AddressOf OnActiveColumnsChanged
			' Uses the property setter, which raises the change and clears the available
			' selection; an empty preset leaves nothing selected.
			SelectedActiveColumn = _activeColumns.FirstOrDefault()
		End Sub

		Private Sub OnAddSelectedColumn()
			If Not CanAddSelectedColumn() Then
				Exit Sub
			End If

			' A favourite entry is unwrapped so that the active list receives the shared plain
			' instance.
			Dim column = ExtractInstanceFromFavoredColumnItem(_selectedAvailableColumn)

			_activeColumns.Add(column)
			' Read after the add, so with three active columns the new one gets index 3.
			column.DisplayIndex = _activeColumns.Count - 1
			column.IsActive = True

			SelectedActiveColumn = column
		End Sub

		Private Shared Function ExtractInstanceFromFavoredColumnItem(column As ColumnItem) As ColumnItem
			Dim result = column
			Dim favoredColumn = TryCast(column, FavoredColumnItem)

			If favoredColumn IsNot Nothing Then
				result = favoredColumn.Column
			End If

			Return result
		End Function

		Private Function CanAddSelectedColumn() As Boolean
			' Compares plain items, which for a favourite is the instance inside the wrapper. After a
			' rebuild the active list can hold the wrapper itself, so both sides are unwrapped.
			Return Not _selectedAvailableColumn Is Nothing AndAlso Not _activeColumns.Any(Function(active) ExtractInstanceFromFavoredColumnItem(active) Is ExtractInstanceFromFavoredColumnItem(_selectedAvailableColumn))
		End Function

		Private Sub OnRemoveSelectedColumn()
			If Not CanRemoveSelectedColumn() Then
				Exit Sub
			End If

			' Kept in a local so the following lines do not depend on the selection property once
			' the collection has changed.
			Dim column = _selectedActiveColumn

			_activeColumns.Remove(_selectedActiveColumn)
			' A DisplayIndex of -1 marks a column that is no longer in the active list.
			column.DisplayIndex = -1
			column.IsActive = False
			UpdateDisplayIndices()
			' Selects the first available entry with the same triple, or Nothing if there is none;
			' the setter clears the active selection.
			SelectedAvailableColumn = FilterAvailableColumnsFor(column.Triple)
		End Sub

		''' <summary>
		''' Renumbers from zero in list order, e.g. after removing B from [A,B,C], A gets 0 and C
		''' gets 1.
		''' </summary>
		Private Sub UpdateDisplayIndices()
			Dim index = 0

			For Each x In _activeColumns
				x.DisplayIndex = index
				index += 1
			Next
		End Sub

		Private Function CanRemoveSelectedColumn() As Boolean
			Return _selectedActiveColumn IsNot Nothing
		End Function

		''' <summary>
		''' For triples [Dose, X] with Dose a favourite, the result is [Dose, Favored(Dose), X], the
		''' wrapper holding the same Dose instance.
		''' </summary>
		Private Function ConvertToColumnItems(triples As IEnumerable(Of MeasurementItemIdentifierTriple)) As List(Of ColumnItem)
			Dim list = New List(Of ColumnItem)

			For Each triple In triples
				Dim columnItem As ColumnItem = ColumnItem.FromColumnHeader(New ListViewColumnHeader(triple, MessengerInstance))

				list.Add(columnItem)

				If _favoritesGroup.Contains(triple.ItemType) Then
					list.Add(New FavoredColumnItem(columnItem))
				End If
			Next

			Return list
		End Function

		''' <summary>
		''' Triples with no available match are skipped and do not consume an index: for [A,
		''' missing, C], A gets 0 and C gets 1.
		''' </summary>
		Private Function FilterAvailableColumnsFor(triples As IEnumerable(Of MeasurementItemIdentifierTriple)) As List(Of ColumnItem)
			Dim list = New List(Of ColumnItem)
			Dim index = 0

			For Each triple In triples
				Dim columnItem = FilterAvailableColumnsFor(triple)

				If columnItem IsNot Nothing Then
					' This writes DisplayIndex on the instance held in the available list, since
					' the lookup returns that instance itself.
					columnItem.DisplayIndex = index
					index += 1
					list.Add(columnItem)
				End If
			Next

			Return list
		End Function

		''' <summary>
		''' Returns the first match in the available list's current order, or Nothing when no item
		''' carries the triple.
		''' </summary>
		Private Function FilterAvailableColumnsFor(triple As MeasurementItemIdentifierTriple) As ColumnItem
			Return _availableColumns.Where(Function(value) value.Triple.Equals(triple)).FirstOrDefault()
		End Function
	End Class
End Namespace
