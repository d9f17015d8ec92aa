' Connects messenger traffic to the measuring settings index. The constructor subscribes four
' handlers. Each handler changes the index, then calls UpdateMeasuringSettingsSets, which
' republishes the whole list of sets. Errors become warning toasts, except during the initial
' load, where they are only logged. Adding a set first flattens its typed setting pairs into one
' Yukon data dictionary, which is stored as the set's Settings.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.MeasuringSettings
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.ViewModels
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace Helpers
	Public Class MeasuringSettingsAdapter
		Private ReadOnly _messenger As IMessenger
		Private ReadOnly _measuringSettingsIndex As IMeasuringSettingsIndex
		Private ReadOnly _yukonSettingsConverter As YukonSettingsConverter
		''' <summary>
		''' Shared by all instances, but only the load handler writes to it.
		''' </summary>
		Private Shared ReadOnly _log As New Obdedex.LogWrapper.Logger(GetType(MeasuringSettingsAdapter).FullName)

		Public Sub New(messenger As IMessenger, measuringSettingsIndex As IMeasuringSettingsIndex)
			Me._messenger = messenger
			Me._measuringSettingsIndex = measuringSettingsIndex
			Me._yukonSettingsConverter = New YukonSettingsConverter()

			' Each registration uses Me as the recipient, and the handlers are Async Sub, so Send
			' returns before their awaited work finishes.
			Me._messenger.Register(Of MainViewModelLoadedMessage)(Me, AddressOf OnMainViewModelLoaded)
			Me._messenger.Register(Of AddMeasuringSettingsSetMessage)(Me, AddressOf OnAddMeasuringSettingsSet)
			Me._messenger.Register(Of EditMeasuringSettingsSetTitleMessage)(Me, AddressOf OnEditMeasuringSettingsSetTitle)
			Me._messenger.Register(Of DeleteMeasuringSettingsSetMessage)(Me, AddressOf OnDeleteMeasuringSettingsSet)
		End Sub

		''' <summary>
		''' Each (type, value) pair may convert into several key/value entries, and all of them are
		''' merged into one flat dictionary. An empty list gives an empty dictionary.
		''' </summary>
		Private Function BuildYukonData(settings As List(Of (Types As Obdedex.MeasurementFramework.Types.ItemType, Values As Obdedex.MeasurementFramework.Values.ValueBase))) As YukonDataDictionary
			Dim data As New YukonDataDictionary()
			For Each setting As (Obdedex.MeasurementFramework.Types.ItemType, Obdedex.MeasurementFramework.Values.ValueBase) In settings
				Dim settingData = Me._yukonSettingsConverter.Convert(setting.Item1, setting.Item2)
				settingData.ToList().ForEach(Sub(x) data.Add(x.Key, x.Value))
			Next

			Return data
		End Function

		Private Async Sub OnDeleteMeasuringSettingsSet(message As DeleteMeasuringSettingsSetMessage)
			Try
				' The list is refreshed only after the delete succeeds. A failure in either step
				' shows the delete warning.
				Await Me._measuringSettingsIndex.Delete(message.Content)
				Await UpdateMeasuringSettingsSets()

			Catch ex As Exception
				Dim toast As New Toast.ToastWarning(My.Resources.ViewModelResources.Toast_DeleteSettingsProfileFailed_Title, My.Resources.ViewModelResources.Toast_DeleteSettingsProfileFailed_Text, ViewModel.Toast.ToastClosingMode.WithUserConfirmation())
				Me._messenger.Send(New ShowToastMessage(toast))
			End Try
		End Sub

		Private Async Sub OnEditMeasuringSettingsSetTitle(message As EditMeasuringSettingsSetTitleMessage)
			Try
				' Reusing Id, CreatedAt and Settings makes AddOrUpdate replace the existing set,
				' changing only its title. The fresh UpdatedAt moves the set to the top of the
				' republished list.
				Await Me._measuringSettingsIndex.AddOrUpdate(New MeasuringSettingsSet() With {
					.Id = message.Item.Id,
					.Title = message.NewTitle,
					.CreatedAt = message.Item.CreatedAt,
					.UpdatedAt = DateTime.UtcNow,
					.Settings = message.Item.Settings
				})
				Await UpdateMeasuringSettingsSets()
			Catch ex As Exception
				Dim toast As New Toast.ToastWarning(My.Resources.ViewModelResources.Toast_AddSettingsProfileFailed_Title, My.Resources.ViewModelResources.Toast_AddSettingsProfileFailed_Text, ViewModel.Toast.ToastClosingMode.WithUserConfirmation())
				Me._messenger.Send(New ShowToastMessage(toast))
			End Try
		End Sub

		Private Async Sub OnMainViewModelLoaded(message As MainViewModelLoadedMessage)
			' The index must be initialized before the first GetAll. A failure is logged and no list
			' is published, since an exception leaving this handler would end the program.
			Try
				Await Me._measuringSettingsIndex.Initialize()
				Await UpdateMeasuringSettingsSets()
			Catch ex As Exception
				_log.Error("Could not load the measuring settings sets", ex)
			End Try
		End Sub

		Private Async Sub OnAddMeasuringSettingsSet(message As AddMeasuringSettingsSetMessage)
			' Conversion runs before the Try block, so it is not covered by the warning toast.
			Dim settingsData As YukonDataDictionary = Me.BuildYukonData(message.Settings)
			' One timestamp is read so that CreatedAt and UpdatedAt of a new set are equal.
			Dim settingsTime As DateTime = DateTime.UtcNow
			Dim item As New MeasuringSettingsSet With {
				.Id = Guid.NewGuid(),
				.Title = message.Title,
				.CreatedAt = settingsTime,
				.UpdatedAt = settingsTime,
				.Settings = settingsData
			}

			Try
				Await Me._measuringSettingsIndex.AddOrUpdate(item)
				Await UpdateMeasuringSettingsSets()

				' The success toast is sent only after both the store and the refresh have
				' succeeded.
				Dim toast As New Toast.ToastSuccess(My.Resources.ViewModelResources.Toast_AddSettingsProfileSuccess_Title, ViewModel.Toast.ToastClosingMode.AutoHide())
				Me._messenger.Send(New ShowToastMessage(toast))
			Catch ex As Exception
				Dim toast As New Toast.ToastWarning(My.Resources.ViewModelResources.Toast_AddSettingsProfileFailed_Title, My.Resources.ViewModelResources.Toast_AddSettingsProfileFailed_Text, ViewModel.Toast.ToastClosingMode.WithUserConfirmation())
				Me._messenger.Send(New ShowToastMessage(toast))
			End Try
		End Sub

		Private Async Function UpdateMeasuringSettingsSets() As Task
			Dim sets = Await Me._measuringSettingsIndex.GetAll()
			' Newest change first: sets updated at 10:00 and at 12:00 are listed with the 12:00
			' set first. Each set is wrapped in a MeasuringSettingsItem.
			Dim list = sets.OrderByDescending(Function(item) item.UpdatedAt).Select(Function(x) New MeasuringSettingsItem(x)).ToList()
			Me._messenger.Send(New UpdateMeasuringSettingsSetsMessage(list))
		End Function
	End Class
End Namespace
