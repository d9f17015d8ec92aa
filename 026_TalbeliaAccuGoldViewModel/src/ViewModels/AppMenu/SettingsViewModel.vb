' Backs the application's settings page. It loads saved values from a shared settings wrapper,
' writes user changes back to it and reports each change to telemetry. Picking a display language
' sends a change request over the messenger. Whenever a DisplayLanguageChangedMessage arrives, the
' unit-setting entries are rebuilt and the language labels raise change notifications. Importing a
' profile library goes through a chain of messenger round trips: pick a zip file, read its
' metadata, ask the user to confirm in a toast, then run the importer while a wait cursor is
' shown.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.IO.Abstractions
Imports System.Resources
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Telemetry
Imports Newtonsoft.Json
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Dtos
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Helpers.Zip
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.AccuGold.ViewModel.ViewModels.Helpers
Imports Talbelia.AccuGold.ViewModel.ViewModels.Settings

Namespace ViewModels.AppMenu
	Public Class SettingsViewModel
		Inherits ViewModelBase


#Region "Private Fields"

		''' <summary>
		''' The single store that every persisted value is read from and written to. The same
		''' instance is handed to each settings entry that RebuildSettings creates.
		''' </summary>
		Private ReadOnly _settingsWrapper As SettingsWrapper
		Private ReadOnly _profileLibraryImporter As IProfileLibraryImporter
		Private ReadOnly _languages As ObservableCollection(Of DisplayLanguageSetting)
		Private ReadOnly _fileSystem As IFileSystem
		''' <summary>
		''' Used both to peek at the archive's metadata before confirming and later by the importer
		''' itself, so both steps read the zip the same way.
		''' </summary>
		Private ReadOnly _zipFileReader As IReadZipFiles
		''' <summary>
		''' The entry fields below are replaced on every rebuild. Only the instances currently in
		''' the two collections are bound.
		''' </summary>
		Private _doseUnitSettingsEntry As DoseUnitSettingsEntry
		Private _doseRateTimeBaseSettingsEntry As DoseRateTimeBaseSettingsEntry
		Private _doseScalingSettingsEntry As SettingsEntry
		Private _unitPositionSettingsEntry As UnitPositionSettingsEntry
		Private _preferredVoltageTypeSettingsEntry As PreferredVoltageTypeSettingsEntry
		Private _dapAreaUnitSettingsEntry As DapAreaUnitSettingsEntry
		Private _dlpLengthUnitSettingsEntry As DlpLengthUnitSettingsEntry
		Private _selectedLanguage As DisplayLanguageSetting
		Private _isAutoQuickStartEnabled As Boolean
		Private _useDapAsIcForQuickStart As Boolean
		Private _useDlpAsIcForQuickStart As Boolean
		Private _autoWaveDownloadSetting As AutoWaveDownloadSettingsEntry
#End Region


#Region "Constructor"
		Public Sub New(messenger As IMessenger,
					   settings As SettingsWrapper,
					   profileLibraryImporter As IProfileLibraryImporter)
			' Production overload that uses the real file system and zip wrapper. The other
			' overload lets callers supply substitutes.
			Me.New(messenger, settings, profileLibraryImporter, New FileSystem(), New ZipFileReaderWrapper())
		End Sub

		Public Sub New(messenger As IMessenger,
					   settings As SettingsWrapper,
					   profileLibraryImporter As IProfileLibraryImporter,
					   fileSystem As IFileSystem,
					   zipFileReader As IReadZipFiles)
			MyBase.New(messenger)

			_settingsWrapper = settings
			_profileLibraryImporter = profileLibraryImporter
			_fileSystem = fileSystem
			_zipFileReader = zipFileReader

			' Display Language list
			_languages = New ObservableCollection(Of DisplayLanguageSetting) From {
				New DisplayLanguageSetting(My.Resources.ViewModelResources.ResourceManager, "AppMenu_Settings_LanguageSelection_English_Content") With {.LanguageCode = "en"},
				New DisplayLanguageSetting(My.Resources.ViewModelResources.ResourceManager, "AppMenu_Settings_LanguageSelection_German_Content") With {.LanguageCode = "de"},
				New DisplayLanguageSetting(My.Resources.ViewModelResources.ResourceManager, "AppMenu_Settings_LanguageSelection_Chinese_Content") With {.LanguageCode = "zh-CN"},
				New DisplayLanguageSetting(My.Resources.ViewModelResources.ResourceManager, "AppMenu_Settings_LanguageSelection_Lithuanian_Content") With {.LanguageCode = "lt"},
				New DisplayLanguageSetting(My.Resources.ViewModelResources.ResourceManager, "AppMenu_Settings_LanguageSelection_French_Content") With {.LanguageCode = "fr"},
				New DisplayLanguageSetting(My.Resources.ViewModelResources.ResourceManager, "AppMenu_Settings_LanguageSelection_Spanish_Content") With {.LanguageCode = "es"}
				}
			' Falls back to the first list item (English) when the saved code matches no entry. An
			' unknown code such as "it" therefore shows English. The field is assigned directly,
			' so no change message or telemetry is sent during construction.
			Dim savedSelectedLanguage = _languages.FirstOrDefault(Function(s) s.LanguageCode = _settingsWrapper.SelectedLanguageCode)
			If savedSelectedLanguage Is Nothing Then
				savedSelectedLanguage = _languages.First()
			End If
			_selectedLanguage = savedSelectedLanguage

			' The backing fields are set directly rather than through the properties, which keeps
			' construction from writing back to the wrapper or emitting telemetry.
			_isAutoQuickStartEnabled = _settingsWrapper.IsAutoQuickStartEnabled
			_useDapAsIcForQuickStart = _settingsWrapper.UseDapAsIcForQuickStart
			_useDlpAsIcForQuickStart = _settingsWrapper.UseDlpAsIcForQuickStart

			ImportProfileLibraryCommand = New TrackingRelayCommand(AddressOf OnImportProfileLibrary, NameOf(SettingsViewModel), NameOf(ImportProfileLibraryCommand))

			' Registers before RebuildSettings so that language changes always lead to a fresh set
			' of entries.
			MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, AddressOf OnDisplayLanguageChangedMessage)

			RebuildSettings()
		End Sub
#End Region


#Region "Public Properties"

		Public Property IsAutoQuickStartEnabled As Boolean
			Get
				Return _isAutoQuickStartEnabled
			End Get
			Set(value As Boolean)
				' MvvmLight's Set only updates the field and raises PropertyChanged when the value
				' differs. The wrapper write and the telemetry event on the next lines run even
				' when the same value is assigned again.
				[Set](NameOf(IsAutoQuickStartEnabled), _isAutoQuickStartEnabled, value)
				_settingsWrapper.IsAutoQuickStartEnabled = value
				Telemetry.Current.TrackEvent("App Setting Changed", "IsAutoQuickStartEnabled", CStr(value))
			End Set
		End Property

		Public Property UseDapAsIcForQuickStart As Boolean
			Get
				Return _useDapAsIcForQuickStart
			End Get
			Set(value As Boolean)
				[Set](NameOf(UseDapAsIcForQuickStart), _useDapAsIcForQuickStart, value)
				_settingsWrapper.UseDapAsIcForQuickStart = value
				Telemetry.Current.TrackEvent("App Setting Changed", "UseDapAsIcForQuickStart", CStr(value))
			End Set
		End Property

		Public Property UseDlpAsIcForQuickStart As Boolean
			Get
				Return _useDlpAsIcForQuickStart
			End Get
			Set(value As Boolean)
				[Set](NameOf(UseDlpAsIcForQuickStart), _useDlpAsIcForQuickStart, value)
				_settingsWrapper.UseDlpAsIcForQuickStart = value
				Telemetry.Current.TrackEvent("App Setting Changed", "UseDlpAsIcForQuickStart", CStr(value))
			End Set
		End Property

		Public Property SelectedLanguage As DisplayLanguageSetting
			Get
				Return _selectedLanguage
			End Get
			Set(value As DisplayLanguageSetting)
				' Must come before the message is sent, because SendChangeDisplayLanguageMessage
				' reads the field rather than the value argument. The message is sent even when
				' the same language is selected again.
				[Set](NameOf(SelectedLanguage), _selectedLanguage, value)
				SendChangeDisplayLanguageMessage()
				Telemetry.Current.TrackEvent("App Setting Changed", "DisplayLanguage", value.LanguageCode)
			End Set
		End Property
		''' <summary>
		''' This collection instance is never replaced. RebuildSettings clears and refills it, so
		''' bindings keep the same object.
		''' </summary>
		Private ReadOnly _UnitSettings As New ObservableCollection(Of SettingsEntry)
		Public ReadOnly Property UnitSettings As ObservableCollection(Of SettingsEntry)
			Get
				Return _UnitSettings
			End Get
		End Property
		Private ReadOnly _AdditionalListUnitSettings As New ObservableCollection(Of SettingsEntry)
		Public ReadOnly Property AdditionalListUnitSettings As ObservableCollection(Of SettingsEntry)
			Get
				Return _AdditionalListUnitSettings
			End Get
		End Property
		Public ReadOnly Property Languages As ObservableCollection(Of DisplayLanguageSetting)
			Get
				Return _languages
			End Get
		End Property

		Public ReadOnly Property AutoWaveDownloadSetting As AutoWaveDownloadSettingsEntry
			Get
				Return _autoWaveDownloadSetting
			End Get
		End Property

		Public ReadOnly Property ImportProfileLibraryCommand As RelayCommand

#End Region


#Region "Private Methods / Event handlers"

		Private Sub OnImportProfileLibrary()
			' The message carries Import as its callback, so whoever handles the file selection
			' drives the next step with the chosen path.
			MessengerInstance.Send(Of SelectProfileLibraryZipMessage)(New SelectProfileLibraryZipMessage(AddressOf Import))
		End Sub

		Private Sub Import(filePath As String)
			' Read before the archive is opened so both versions can go into the confirmation
			' text.
			Dim currentVersion = GetCurrentProfileLibraryVersion()
			Dim newVersion = ""
			Dim fileContent = ""
			GetMetaDataFromZip(filePath, newVersion, fileContent)
			' An empty version covers three cases: the archive has no library.json, the JSON has
			' no header version, or any exception occurred while reading. Each case shows the
			' failure toast instead of a confirmation.
			If newVersion = "" Then
				ImportProfileLibraryFailed()
				Return
			End If
			' The body is formatted with the current version as {0} and the new version as {1}.
			' Confirming runs OnImportConfirmed for the same path. Cancelling runs an empty
			' action. The readme text, or "" when there is none, is passed as the last argument.
			Dim newToast = New ToastInfo(My.Resources.ViewModelResources.AppMenu_Settings_ImportProfileLibrary_Dialog_Title,
										 String.Format(My.Resources.ViewModelResources.AppMenu_Settings_ImportProfileLibrary_Dialog_Body, currentVersion, newVersion),
										 Sub() OnImportConfirmed(filePath),
										 My.Resources.ViewModelResources.AppMenu_Settings_ImportProfileLibrary_Dialog_PrimaryButton_Text,
										 Nothing,
										 Nothing,
										 Sub()
										 End Sub,
										 My.Resources.ViewModelResources.AppMenu_Settings_ImportProfileLibrary_Dialog_CancelButton_Text,
										 fileContent)
			MessengerInstance.Send(Of ShowToastMessage)(New ShowToastMessage(newToast))
		End Sub

		Private Function GetCurrentProfileLibraryVersion() As String
			' Builds a new provider and loads the tree from the file system on every call, so the
			' version reflects what is on disk right now.
			Dim tree = New ProfileTreeProvider().LoadTree(_fileSystem)
			Return tree.FileVersion
		End Function

		Private Sub GetMetaDataFromZip(filePath As String,
									   ByRef version As String,
									   ByRef fileContent As String)
			Try
				' Only these entry names are requested. The result is keyed by the entry names
				' that were found, which is why library.json is checked before it is used.
				Dim fileNames = New List(Of String) From {"library.json", "readme.md", "readme.txt"}
				Dim stream = _zipFileReader.ReadArchiveEntriesInMemory(filePath, fileNames)
				If Not stream.ContainsKey("library.json") Then
					version = ""
					Return
				End If
				' Rewinds the entry stream to its start before reading, so ReadToEnd returns the
				' whole JSON even if the in-memory copy was left positioned at its end.
				Dim streamReader = New StreamReader(stream("library.json"))
				streamReader.DiscardBufferedData()
				streamReader.BaseStream.Seek(0, SeekOrigin.Begin)
				Dim importDto = JsonConvert.DeserializeObject(Of ProfileLibraryImportDto)(streamReader.ReadToEnd())
				' Null propagation turns any missing level (no DTO, payload, header or version)
				' into "".
				version = If(importDto?.Payload?.Header?.FileVersion, "")
				' If both readme files exist, whichever the returned collection enumerates first
				' is used. Blank content leaves fileContent at the caller's value.
				Dim readmeStream = stream.Where(Function(k) {"readme.md", "readme.txt"}.Contains(k.Key)).Select(Function(m) m.Value).FirstOrDefault
				If readmeStream IsNot Nothing Then
					Dim readmeStreamReader = New StreamReader(readmeStream)
					readmeStreamReader.DiscardBufferedData()
					readmeStreamReader.BaseStream.Seek(0, SeekOrigin.Begin)
					Dim readmeFileContent = readmeStreamReader.ReadToEnd()
					If Not String.IsNullOrWhiteSpace(readmeFileContent) Then
						fileContent = readmeFileContent
					End If
				End If
			Catch ex As Exception
				' Any failure, whether archive, stream or JSON, clears both outputs so the caller
				' treats the file as unusable.
				version = ""
				fileContent = ""
			End Try
		End Sub

		''' <summary>
		''' A warning that stays open until the user confirms it. It is shared by the metadata
		''' failure and the import failure.
		''' </summary>
		Private Sub ImportProfileLibraryFailed()
			Dim newToast = New ToastWarning(My.Resources.ViewModelResources.AppMenu_Settings_ImportProfileLibraryFailed_Dialog_Title,
											My.Resources.ViewModelResources.AppMenu_Settings_ImportProfileLibraryFailed_Dialog_Body,
											ToastClosingMode.WithUserConfirmation())
			MessengerInstance.Send(Of ShowToastMessage)(New ShowToastMessage(newToast))
		End Sub

		Private Sub OnImportConfirmed(filePath As String)
			' The import runs synchronously between these two messages, so the wait cursor covers
			' its whole duration.
			MessengerInstance.Send(Of ShowWaitCursorMessage)(New ShowWaitCursorMessage)
			Dim success = _profileLibraryImporter.ImportProfileLibrary(filePath, _fileSystem, _zipFileReader)
			MessengerInstance.Send(Of HideWaitCursorMessage)(New HideWaitCursorMessage)
			If success Then
				Dim newToast = New ToastSuccess(My.Resources.ViewModelResources.AppMenu_Settings_ImportProfileLibrarySuccess_Dialog_Title,
												My.Resources.ViewModelResources.AppMenu_Settings_ImportProfileLibrarySuccess_Dialog_Content,
												ToastClosingMode.AutoHide())
				MessengerInstance.Send(Of ShowToastMessage)(New ShowToastMessage(newToast))
				' Sent only after a successful import, once the success toast has been queued.
				MessengerInstance.Send(Of ProfileLibraryImportFinishedMessage)(New ProfileLibraryImportFinishedMessage())
			Else
				ImportProfileLibraryFailed()
			End If
		End Sub

		Private Sub OnDisplayLanguageChangedMessage(obj As DisplayLanguageChangedMessage)
			RebuildSettings()
		End Sub

		''' <summary>
		''' Creates fresh entry objects from the wrapper every time, so each rebuild starts from the
		''' currently persisted values.
		''' </summary>
		Private Sub RebuildSettings()
			_autoWaveDownloadSetting = New AutoWaveDownloadSettingsEntry(_settingsWrapper, MessengerInstance)

			_UnitSettings.Clear()
			_AdditionalListUnitSettings.Clear()

			_doseUnitSettingsEntry = New DoseUnitSettingsEntry(_settingsWrapper, MessengerInstance)
			_doseRateTimeBaseSettingsEntry = New DoseRateTimeBaseSettingsEntry(_settingsWrapper, MessengerInstance)
			_doseScalingSettingsEntry = New DoseScalingSettingsEntry(_settingsWrapper, MessengerInstance)
			_unitPositionSettingsEntry = New UnitPositionSettingsEntry(_settingsWrapper, MessengerInstance)
			_preferredVoltageTypeSettingsEntry = New PreferredVoltageTypeSettingsEntry(_settingsWrapper, MessengerInstance)
			_dapAreaUnitSettingsEntry = New DapAreaUnitSettingsEntry(_settingsWrapper, MessengerInstance)
			_dlpLengthUnitSettingsEntry = New DlpLengthUnitSettingsEntry(_settingsWrapper, MessengerInstance)

			' The add order is the display order and differs from the creation order above: dose
			' unit, rate time base, DAP area, DLP length, voltage type.
			_UnitSettings.Add(_doseUnitSettingsEntry)
			_UnitSettings.Add(_doseRateTimeBaseSettingsEntry)
			_UnitSettings.Add(_dapAreaUnitSettingsEntry)
			_UnitSettings.Add(_dlpLengthUnitSettingsEntry)
			_UnitSettings.Add(_preferredVoltageTypeSettingsEntry)

			_AdditionalListUnitSettings.Add(_doseScalingSettingsEntry)
			_AdditionalListUnitSettings.Add(_unitPositionSettingsEntry)

			' AutoWaveDownloadSetting now points at a new instance and needs this notification for
			' bindings to pick it up. The two collections are the same objects, but they are
			' notified as well.
			RaisePropertyChanged(NameOf(AutoWaveDownloadSetting))
			RaisePropertyChanged(NameOf(UnitSettings))
			RaisePropertyChanged(NameOf(AdditionalListUnitSettings))
		End Sub

		Private Sub SendChangeDisplayLanguageMessage()
			MessengerInstance.Send(Of ChangeDisplayLanguageMessage)(New ChangeDisplayLanguageMessage(_selectedLanguage.LanguageCode))
		End Sub
#End Region
	End Class


	''' <summary>
	''' One entry in the language list. It holds a resource key rather than fixed text, so its label
	''' follows the current UI culture.
	''' </summary>
	Public Class DisplayLanguageSetting
		Inherits ViewModelBase

		Private ReadOnly _resourceManager As ResourceManager
		Private ReadOnly _resourceKey As String

		''' <summary>
		''' The "en" default is overridden for every list item by the With initializers in
		''' SettingsViewModel.
		''' </summary>
		Public Property LanguageCode As String = "en"

		Public Sub New(resourceManager As ResourceManager, resourcekey As String)
			_resourceManager = resourceManager
			_resourceKey = resourcekey
			' No messenger is passed in, so MvvmLight's ViewModelBase falls back to the default
			' messenger here, not the one injected into SettingsViewModel.
			MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, AddressOf OnDisplayLanguageChangedMessage)
			RaisePropertyChanged(NameOf(Label))
		End Sub

		Public ReadOnly Property Label As String
			Get
				' Resolved on every read, so a notification after the culture changes is enough to
				' show translated text.
				Return _resourceManager.GetString(_resourceKey, System.Globalization.CultureInfo.CurrentUICulture)
			End Get
		End Property

		''' <summary>
		''' Returns the same text as Label, so controls that render items through ToString also show
		''' the localized name.
		''' </summary>
		Public Overrides Function ToString() As String
			Return _resourceManager.GetString(_resourceKey, System.Globalization.CultureInfo.CurrentUICulture)
		End Function

		Private Sub OnDisplayLanguageChangedMessage(obj As DisplayLanguageChangedMessage)
			RaisePropertyChanged(NameOf(Label))
		End Sub
	End Class
End Namespace
