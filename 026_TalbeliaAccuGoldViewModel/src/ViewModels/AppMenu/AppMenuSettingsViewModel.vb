' Drives the settings page of the app menu: display language, automatic quick start, two lists of
' unit setting entries, and import of a profile library zip. The language list is fixed in code,
' and the current choice comes from stored settings. Changing the language sends a message, and
' the resulting DisplayLanguageChangedMessage makes RebuildSettings recreate every unit entry.
' Importing runs through callbacks: the command asks another receiver for a zip path, and Import
' reads the version inside it. A toast then asks the user to confirm, and OnImportConfirmed runs
' the importer and reports the result with further toasts and messages.
Imports System.IO.Abstractions
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Linq
Imports Newtonsoft.Json
Imports Obdedex.BuildingBlocks.Telemetry
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Dtos
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Helpers.Zip
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.AccuGold.ViewModel.ViewModels.Helpers
Imports Talbelia.AccuGold.ViewModel.ViewModels.Settings

Namespace ViewModels.AppMenu
    Public Class AppMenuSettingsViewModel
        Inherits ViewModelBase

        ''' <summary>
        ''' Shared settings store; it supplies the initial values and is handed, with the messenger,
        ''' to every settings entry.
        ''' </summary>
        Private ReadOnly _settingsWrapper As SettingsWrapper
        Private ReadOnly _profileLibraryImporter As IProfileLibraryImporter
        Private ReadOnly _languages As ObservableCollection(Of DisplayLanguageSetting)
        Private ReadOnly _fileSystem As IFileSystem
        Private ReadOnly _zipFileReader As IReadZipFiles
        Private _doseUnitSettingsEntry As DoseUnitSettingsEntry
        Private _doseRateTimeBaseSettingsEntry As DoseRateTimeBaseSettingsEntry
        Private _doseScalingSettingsEntry As SettingsEntry
        Private _unitPositionSettingsEntry As UnitPositionSettingsEntry

        Private _preferredVoltageTypeSettingsEntry As PreferredVoltageTypeSettingsEntry
        Private _dapAreaUnitSettingsEntry As DapAreaUnitSettingsEntry
        Private _dlpLengthUnitSettingsEntry As DlpLengthUnitSettingsEntry
        Private _selectedLanguage As DisplayLanguageSetting
        Private _isAutoQuickStartEnabled As Boolean

        Sub New(ByVal messenger As IMessenger, ByVal settings As SettingsWrapper, profileLibraryImporter As IProfileLibraryImporter)
            Me.New(messenger, settings, profileLibraryImporter, New FileSystem(), New ZipFileReaderWrapper())
        End Sub

        Sub New(ByVal messenger As IMessenger, ByVal settings As SettingsWrapper,
                profileLibraryImporter As IProfileLibraryImporter, fileSystem As IFileSystem, zipFileReader As IReadZipFiles)
            MyBase.New(messenger)
            _settingsWrapper = settings
            _profileLibraryImporter = profileLibraryImporter
            _fileSystem = fileSystem
            _zipFileReader = zipFileReader

            'init languages
            _languages = New ObservableCollection(Of DisplayLanguageSetting) From
                {New DisplayLanguageSetting(ViewModelResources.ResourceManager, "AppMenu_Settings_LanguageSelection_English_Content") With {.LanguageCode = "en"},
                New DisplayLanguageSetting(ViewModelResources.ResourceManager, "AppMenu_Settings_LanguageSelection_German_Content") With {.LanguageCode = "de"},
                New DisplayLanguageSetting(ViewModelResources.ResourceManager, "AppMenu_Settings_LanguageSelection_Chinese_Content") With {.LanguageCode = "zh-CN"},
                New DisplayLanguageSetting(ViewModelResources.ResourceManager, "AppMenu_Settings_LanguageSelection_Lithuanian_Content") With {.LanguageCode = "lt"},
                New DisplayLanguageSetting(ViewModelResources.ResourceManager, "AppMenu_Settings_LanguageSelection_French_Content") With {.LanguageCode = "fr"},
                New DisplayLanguageSetting(ViewModelResources.ResourceManager, "AppMenu_Settings_LanguageSelection_Spanish_Content") With {.LanguageCode = "es"}}

            ' A stored code that is not in the list, for example "it", finds no match and falls
            ' back to the first entry, English; the list is never empty, so First cannot throw.
            Dim matchingLanguage As DisplayLanguageSetting = _languages.FirstOrDefault(Function(s) s.LanguageCode = _settingsWrapper.SelectedLanguageCode)
            If matchingLanguage Is Nothing Then
                matchingLanguage = _languages.First()
            End If
            _selectedLanguage = matchingLanguage


            ' Assigning the field directly skips the property setter, so loading the stored value
            ' neither writes it back nor records telemetry.
            _isAutoQuickStartEnabled = _settingsWrapper.IsAutoQuickStartEnabled

            _ImportProfileLibraryCommand = New TrackingRelayCommand(AddressOf OnImportProfileLibrary, NameOf(AppMenuSettingsViewModel), NameOf(ImportProfileLibraryCommand))

            MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, AddressOf OnDisplayLanguageChangedMessage)

            ' Build settings list
            RebuildSettings()
        End Sub

        Private Sub OnImportProfileLibrary()
            ' The zip path comes back through the Import callback, which runs when the receiver of
            ' the selection message invokes it.
            MessengerInstance.Send(New SelectProfileLibraryZipMessage(AddressOf Import))
        End Sub

        Private Sub Import(filePath As String)
            ' The installed version is read first so that both versions can be placed side by side
            ' in the confirmation text.
            Dim currentVersion = GetCurrentProfileLibraryVersion()
            Dim newVersion = GetImportProfileLibraryVersion(filePath)

            ' An empty version means the zip had no readable library.json or header version; it is
            ' treated as an invalid file, and the user is not asked anything.
            If newVersion = "" Then
                ImportProfileLibraryFailed()
                Return
            End If

            ' The confirm action captures filePath, so the same file is imported later; the cancel
            ' action is an empty lambda, so declining changes nothing.
            Dim toast = New ToastInfo(AppMenu_Settings_ImportProfileLibrary_Dialog_Title,
                                      String.Format(AppMenu_Settings_ImportProfileLibrary_Dialog_Body, currentVersion, newVersion),
                                      Sub() OnImportConfirmed(filePath),
                                      AppMenu_Settings_ImportProfileLibrary_Dialog_PrimaryButton_Text,
                                      Nothing, Nothing,
                                      Sub()
                                      End Sub,
                                      AppMenu_Settings_ImportProfileLibrary_Dialog_CancelButton_Text)

            ' CloseMenu is False on every ShowToastMessage this class sends, so the toast is shown
            ' without requesting that the app menu close.
            MessengerInstance.Send(New ShowToastMessage(toast) With {.CloseMenu = False})
        End Sub

        Private Function GetCurrentProfileLibraryVersion() As String
            ' A new provider loads the tree through the file-system abstraction on each call, so
            ' the version reflects the currently installed library rather than a kept tree.
            Return New ProfileTreeProvider().LoadTree(_fileSystem).FileVersion
        End Function

        Private Function GetImportProfileLibraryVersion(filePath As String) As String
            Dim version As String = ""
            Try
                ' Only the library.json entry is read into memory; a missing entry yields Nothing,
                ' and the method returns "" at once.
                Dim memoryStream As MemoryStream = _zipFileReader.ReadArchiveEntryInMemory(filePath, "library.json")
                If memoryStream Is Nothing Then Return ""

                Dim reader As StreamReader = New StreamReader(memoryStream)
                ' Discarding buffered data and seeking to offset 0 makes ReadToEnd start at the
                ' beginning of the entry, even if filling the stream left its position at the end.
                reader.DiscardBufferedData()
                reader.BaseStream.Seek(0, SeekOrigin.Begin)
                Dim profileLibraryImportDto As ProfileLibraryImportDto = JsonConvert.DeserializeObject(Of ProfileLibraryImportDto)(reader.ReadToEnd())
                ' The null-conditional chain turns a missing payload, header or version into "";
                ' for example, a JSON object with no Payload gives "" instead of throwing.
                version = If(profileLibraryImportDto?.Payload?.Header?.FileVersion Is Nothing, "", profileLibraryImportDto.Payload.Header.FileVersion)
            Catch ex As Exception
                ' Any failure, such as a corrupt archive or malformed JSON, becomes "", which
                ' Import reports as a failed import.
                version = ""
            End Try
            Return version
        End Function

        Private Sub ImportProfileLibraryFailed()
            Dim toast = New ToastWarning(AppMenu_Settings_ImportProfileLibraryFailed_Dialog_Title,
                                         AppMenu_Settings_ImportProfileLibraryFailed_Dialog_Body,
                                         ToastClosingMode.WithUserConfirmation())
            MessengerInstance.Send(New ShowToastMessage(toast) With {.CloseMenu = False})
        End Sub

        Private Sub OnImportConfirmed(filePath As String)
            MessengerInstance.Send(New ShowWaitCursorMessage())
            ' The import runs synchronously on the calling thread between the show and hide
            ' wait-cursor messages and returns a Boolean success flag.
            Dim success = _profileLibraryImporter.ImportProfileLibrary(filePath, _fileSystem, _zipFileReader)
            MessengerInstance.Send(New HideWaitCursorMessage())

            If success Then
                Dim toast = New ToastSuccess(AppMenu_Settings_ImportProfileLibrarySuccess_Dialog_Title,
                                             AppMenu_Settings_ImportProfileLibrarySuccess_Dialog_Content,
                                             ToastClosingMode.AutoHide())
                MessengerInstance.Send(New ShowToastMessage(toast) With {.CloseMenu = False})

                ' Only a successful import announces completion, so listeners act only on a
                ' library that was actually imported; a failure sends just the warning toast.
                MessengerInstance.Send(New ProfileLibraryImportFinishedMessage())
            Else
                ImportProfileLibraryFailed()
            End If
        End Sub

        Private Sub OnDisplayLanguageChangedMessage(obj As DisplayLanguageChangedMessage)
            RebuildSettings()
        End Sub

        Private Sub RebuildSettings()
            ' Both collections are created by their property initializers before the constructor
            ' body runs, so this is valid on the first call from the constructor. Clearing keeps
            ' the same instances the view is bound to.
            UnitSettings.Clear()
            AdditionalListUnitSettings.Clear()

            ' Every entry is recreated on each rebuild, so after a language change no earlier
            ' entry instance remains in either list.
            _doseUnitSettingsEntry = New DoseUnitSettingsEntry(_settingsWrapper, MessengerInstance)
            _doseRateTimeBaseSettingsEntry = New DoseRateTimeBaseSettingsEntry(_settingsWrapper, MessengerInstance)
            _doseScalingSettingsEntry = New DoseScalingSettingsEntry(_settingsWrapper, MessengerInstance)
            _unitPositionSettingsEntry = New UnitPositionSettingsEntry(_settingsWrapper, MessengerInstance)
            _preferredVoltageTypeSettingsEntry = New PreferredVoltageTypeSettingsEntry(_settingsWrapper, MessengerInstance)
            _dapAreaUnitSettingsEntry = New DapAreaUnitSettingsEntry(_settingsWrapper, MessengerInstance)
            _dlpLengthUnitSettingsEntry = New DlpLengthUnitSettingsEntry(_settingsWrapper, MessengerInstance)

            ' The Add order, not the construction order, sets each list's item order; for example,
            ' the area and length units come before the preferred voltage type.
            UnitSettings.Add(_doseUnitSettingsEntry)
            UnitSettings.Add(_doseRateTimeBaseSettingsEntry)
            UnitSettings.Add(_dapAreaUnitSettingsEntry)
            UnitSettings.Add(_dlpLengthUnitSettingsEntry)
            UnitSettings.Add(_preferredVoltageTypeSettingsEntry)
            AdditionalListUnitSettings.Add(_doseScalingSettingsEntry)
            AdditionalListUnitSettings.Add(_unitPositionSettingsEntry)

            ' The collections already raise their own change events; these extra notifications
            ' prompt bindings to re-read the properties as well.
            RaisePropertyChanged(NameOf(UnitSettings))
            RaisePropertyChanged(NameOf(AdditionalListUnitSettings))
        End Sub

        Private Sub SendCloseAppMenuMessage()
            MessengerInstance.Send(New CloseAppMenuMessage())
        End Sub

        Private Sub SendChangeDisplayLanguageMessage()
            MessengerInstance.Send(New ChangeDisplayLanguageMessage(_selectedLanguage.LanguageCode))
        End Sub

        Public Property IsAutoQuickStartEnabled As Boolean
            Get
                Return _isAutoQuickStartEnabled
            End Get
            Set(value As Boolean)
                ' Set updates the field and raises PropertyChanged only when the value differs,
                ' but the settings write and the telemetry event below run on every assignment.
                [Set](Of Boolean)("IsAutoQuickStartEnabled", _isAutoQuickStartEnabled, value)
                _settingsWrapper.IsAutoQuickStartEnabled = value
                Telemetry.Current.TrackEvent("App Setting Changed", "IsAutoQuickStartEnabled", CStr(value))
            End Set
        End Property

        Public Property SelectedLanguage As DisplayLanguageSetting
            Get
                Return _selectedLanguage
            End Get
            Set(value As DisplayLanguageSetting)
                ' The change message is sent even when the same language is assigned again, and it
                ' reads _selectedLanguage, which Set has already updated.
                [Set](Of DisplayLanguageSetting)("SelectedLanguage", _selectedLanguage, value)
                SendChangeDisplayLanguageMessage()
                Telemetry.Current.TrackEvent("App Setting Changed", "DisplayLanguage", value.LanguageCode)
            End Set
        End Property

        ''' <summary>
        ''' Initialized once and never replaced; RebuildSettings only empties and refills it.
        ''' </summary>
        ReadOnly Property UnitSettings As New ObservableCollection(Of SettingsEntry)

        ReadOnly Property AdditionalListUnitSettings As New ObservableCollection(Of SettingsEntry)

        Public ReadOnly Property Languages As ObservableCollection(Of DisplayLanguageSetting)
            Get
                Return _languages
            End Get
        End Property

        ReadOnly Property ImportProfileLibraryCommand As RelayCommand
    End Class
End Namespace
