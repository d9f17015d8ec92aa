' Tracks the measurement profiles most recently used to start a measurement, and rebuilds them as
' file items for display. Starting with a custom preset records its file path, while starting with
' a library preset records its ID. Both kinds of key go into one settings list of key and date
' strings, sorted newest first and capped at ten. GetRecentProfiles parses those strings, resolves
' each key against the profile library tree or else treats it as a file path, drops profiles whose
' file no longer exists, and returns at most six.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Astatine.Yukon
Imports System.IO
Imports System.IO.Abstractions

Namespace ViewModels.Helpers

    Public Class RecentlyUsedMeasurementProfilesProvider
        Implements IProvideRecentlyUsedMeasurementProfiles

        ''' <summary>
        ''' Separates the profile key from its last-used date in each stored entry. The single
        ''' colons in time text do not match this delimiter.
        ''' </summary>
        Private Shared ReadOnly SettingsEntryDelimiter As String = "::"

        Private ReadOnly _messenger As IMessenger
        Private ReadOnly _settingsWrapper As SettingsWrapper
        Private ReadOnly _fileSystem As IFileSystem

        Public Sub New(messenger As IMessenger, settingsWrapper As SettingsWrapper, fileSystem As IFileSystem)
            _messenger = messenger
            _settingsWrapper = settingsWrapper
            _fileSystem = fileSystem

            _messenger.Register(Of SetCustomPresetAndStartMeasuringMessage)(Me, AddressOf OnSetCustomPresetAndStartMeasuringMessage)
            _messenger.Register(Of SetLibraryPresetAndStartMeasuringMessage)(Me, AddressOf OnSetLibraryPresetAndStartMeasuringMessage)
        End Sub

        Public Function GetRecentProfiles() As IEnumerable(Of ProfileFileItem) Implements IProvideRecentlyUsedMeasurementProfiles.GetRecentProfiles
            Dim recentProfiles As New List(Of ProfileFileItem)
            Dim recentProfilesFromSettings = GetRecentProfilesFromSettings()

            ' The library tree is loaded from the file system on every call, so the result
            ' reflects the current library contents.
            Dim treeProvider = New ProfileTreeProvider()
            Dim tree = treeProvider.LoadTree(_fileSystem)

            For Each rpfs In recentProfilesFromSettings
                Dim profileId = rpfs.Key
                Dim lastUsedDate = rpfs.Value

                ' A key that matches no library profile ID is taken to be the file path of a
                ' custom profile.
                Dim libraryProfile = treeProvider.GetProfileById(profileId, tree)
                Dim fileItem As ProfileFileItem

                If libraryProfile IsNot Nothing Then
                    fileItem = GenerateLibraryProfileFileItem(libraryProfile, lastUsedDate, treeProvider)
                Else
                    fileItem = GenerateCustomProfileFileItem(profileId, lastUsedDate)
                End If

                If fileItem IsNot Nothing Then
                    recentProfiles.Add(fileItem)
                End If
            Next

            ' Entries are visited in the order read from settings, which
            ' UpdateRecentProfilesSettings builds from a newest-first sort. The first six
            ' surviving items therefore favour the most recent profiles.
            Return recentProfiles.Take(6)
        End Function

        Private Function GetRecentProfilesFromSettings() As Dictionary(Of String, Date)
            Dim recentProfilesFromSettings As New Dictionary(Of String, Date)

            Dim settings = _settingsWrapper.RecentlyUsedMeasurementProfiles
            For Each settingString In settings
                ' Splitting on the delimiter gives the key in the first piece and the date text in
                ' the second.
                Dim entrySplit = settingString.Split({SettingsEntryDelimiter}, StringSplitOptions.RemoveEmptyEntries)
                Dim profileId = entrySplit(0)
                Dim lastUsedDate As Date

                ' The date was written with Date.ToString in the current culture and is parsed
                ' back the same way. An entry that fails to parse is left out.
                If Date.TryParse(entrySplit(1), lastUsedDate) Then
                    recentProfilesFromSettings.Add(profileId, lastUsedDate)
                End If
            Next

            Return recentProfilesFromSettings
        End Function

        Private Function GenerateLibraryProfileFileItem(profile As ProfileTreeProfileEntry, lastUsedDate As Date, profileTreeProvider As IProfileTreeProvider) As ProfileFileItem
            Dim profilePath As String = CStr(profileTreeProvider.GetProfilePath(profile.Profile))

            ' only add profile file if it still exists in the Library 
            If Not _fileSystem.File.Exists(profilePath) Then
                Return Nothing
            End If

            Return New ProfileFileItem(profilePath, profile.Id, profile.Label, profile.Label, String.Empty, profile.LabelLong, lastUsedDate)
        End Function

        ''' <summary>
        ''' The stored key is the full path. The displayed name is the file name without its
        ''' extension, and the long label is the path itself.
        ''' </summary>
        Private Function GenerateCustomProfileFileItem(filePath As String, lastUsedDate As Date) As ProfileFileItem
            Dim profileName = Path.GetFileNameWithoutExtension(filePath)

            ' only add profile file if it still exists on the filesystem
            If Not _fileSystem.File.Exists(filePath) Then
                Return Nothing
            End If

            Return New ProfileFileItem(filePath, String.Empty, profileName, profileName, String.Empty, filePath, lastUsedDate)
        End Function

        Private Sub OnSetCustomPresetAndStartMeasuringMessage(msg As SetCustomPresetAndStartMeasuringMessage)
            UpdateRecentProfilesSettings(msg.PresetFilePath)
        End Sub

        Private Sub OnSetLibraryPresetAndStartMeasuringMessage(msg As SetLibraryPresetAndStartMeasuringMessage)
            UpdateRecentProfilesSettings(msg.PresetId)
        End Sub

        Private Sub UpdateRecentProfilesSettings(profileId As String)
            Dim recentProfiles = GetRecentProfilesFromSettings()
            If recentProfiles.ContainsKey(profileId) Then
                recentProfiles.Remove(profileId)
            End If

            ' Re-adding the profile with the current time moves an existing entry to the top
            ' instead of keeping its old date.
            recentProfiles.Add(profileId, Date.Now)

            Dim sorted = recentProfiles.OrderByDescending(
                    Function(entry) entry.Value
                ).Select(
                    Function(entry) entry
                )

            ' Ten stored entries plus a new one make eleven, so sorting newest first and taking
            ' ten drops the oldest.
            Dim taken = sorted.Take(10)
            Dim newSettings = taken.ToDictionary(Function(pair) pair.Key, Function(pair) pair.Value)

            SaveRecentProfileSettings(newSettings)
        End Sub

        Private Sub SaveRecentProfileSettings(newRecentProfiles As Dictionary(Of String, Date))
            Dim settingsList As New List(Of String)

            For Each keyValuePair In newRecentProfiles
                ' Each entry is written as the key, then the delimiter, then the default ToString
                ' form of the date, which GetRecentProfilesFromSettings parses back.
                Dim entry = $"{keyValuePair.Key}{SettingsEntryDelimiter}{keyValuePair.Value.ToString()}"
                settingsList.Add(entry)
            Next

            _settingsWrapper.RecentlyUsedMeasurementProfiles = settingsList
        End Sub

    End Class

End Namespace
