Imports System.Collections.ObjectModel
Imports Obdedex.BuildingBlocks.Tracking.Contract
Imports Obdedex.LogWrapper
Imports Microsoft.Win32
Imports System.Threading.Tasks

''' <summary>
''' Class for tracking usage of other Office applications mostly Office
''' </summary>
Public Class ApplicationVersionTracker
    Private Shared ReadOnly Log As New Logger("Obdedex.BuildingBlocks.Tracking.ApplicationVersionTracker")
    Private ReadOnly _registry As IWrapTheRegistry
    Private ReadOnly _tracker As ITrackUsage
    Private ReadOnly _file As IFileVersionExtractor
    ''' <summary>
    ''' Contains all office applications to track.
    ''' </summary>
    Public Property OfficeApplicationNamesToTrack As IEnumerable(Of String) = {}
    ''' <summary>
    ''' Contains all file extensions to extract executables from for tracking.
    ''' </summary>
    Public Property FileExtensionsToCheck As IEnumerable(Of String) = {}
    Public ReadOnly Property ApplicationNameTranslator As New ApplicationNameTranslationCollection
    ''' <summary>
    ''' Lets the registry and file access be replaced. The arguments are stored without null
    ''' checks.
    ''' </summary>
    Friend Sub New(tracker As ITrackUsage,
                   registry As IWrapTheRegistry,
                   file As IFileVersionExtractor)
        _tracker = tracker
        _registry = registry
        _file = file
    End Sub

    ''' <summary>
    ''' Uses the live registry and file system.
    ''' </summary>
    Public Sub New(tracker As ITrackUsage)
        Me.New(tracker, New RegistryWrapper, New FileVersionExtractor)
    End Sub

    ''' <summary>
    ''' Tracks all installed applications asyncronously.
    ''' </summary>
    ''' <returns>Task</returns>
    Public Function TrackInstalledApplicationsAsync() As Task
        ' Runs on the thread pool. Scan failures are caught and logged inside, so the returned
        ' task does not carry them.
        Return Task.Run(Sub() TrackInstalledApplications())
    End Function

    ''' <summary>
    ''' Searches for all installed Office applications und every file georgraphically mapped to a file extension.
    ''' </summary>
    Public Sub TrackInstalledApplications()
        ' Each gathering step has its own catch, so one source failing still lets the other
        ' report. This catch mainly covers sending the events.
        Try
            'Holds application name mapped to a list with all versions.
            Dim apps As New Dictionary(Of String, List(Of String))
            ' Office first, then the file-extension lookup, into one dictionary. Both use
            ' upper-case keys, so EXCEL.EXE found by extension merges with the EXCEL Office
            ' entry.
            AddInstalledOfficeVersions(apps)
            AddInstalledAppsAndVersionsFromFileExtensions(apps)
            Tracking(apps)
        Catch ex As Exception
            Log.Error("Could not track installed applications.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends one IsInstalled event per application, then one event per distinct version.
    ''' Example: EXCEL with {"16.0","16.0"} sends ("Context","Excel","IsInstalled") and
    ''' ("Context","ExcelVersion","16.0") once.
    ''' </summary>
    Private Sub Tracking(apps As Dictionary(Of String, List(Of String)))
        For Each item In apps
            Dim context = ToPascalCase(item.Key)
            _tracker.TrackEvent("Context", context, "IsInstalled")
            ' Distinct is needed because the Office registry and the file's Major.Minor can
            ' both yield "16.0".
            For Each version In item.Value.Distinct
                _tracker.TrackEvent("Context", $"{context}Version", version)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Converts key to pascal case. In example a "EXCEL" to "Excel" or a "COM HOWEVERYTHING" to "Com Howeverything"
    ''' </summary>
    ''' <param name="key">Key to convert</param>
    ''' <returns>key in pascal case</returns>
    Private Function ToPascalCase(key As String) As String
        ' ProperCase capitalizes each word and lowercases the rest, so event names do not
        ' depend on registry or file-name casing.
        Return StrConv(key, VbStrConv.ProperCase)
    End Function


    ''' <summary>
    ''' Seraches for every application contained in <see cref="OfficeApplicationNamesToTrack"/> but only Office applications.
    ''' </summary>
    ''' <param name="apps">Dictionary that holds the key value pairs where as a key the application name is contained and as value a List of all tracked versions.</param>
    Private Sub AddInstalledOfficeVersions(apps As Dictionary(Of String, List(Of String)))
        Try
            For Each officeAppName In OfficeApplicationNamesToTrack
                ' Registry subkey names are also upper-cased, so matching ignores case. The
                ' same form becomes the dictionary key.
                Dim key = officeAppName.ToUpperInvariant()
                Dim versions As IEnumerable(Of String) = GetInstalledOfficeVersions(key)
                AddApplicationVersions(apps, versions, key)
            Next
        Catch ex As Exception
            ' A failure for one name ends the loop. Versions already gathered for earlier
            ' names stay in apps.
            Log.Error("Could not track installed excel version.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The key is created only once a version exists, so an application with no versions gets
    ''' no IsInstalled event.
    ''' </summary>
    Private Shared Sub AddApplicationVersions(apps As Dictionary(Of String, List(Of String)), versions As IEnumerable(Of String), name As String)
        For Each version In versions.Distinct()
            If Not apps.ContainsKey(name) Then apps.Add(name, New List(Of String))
            apps(name).Add(version)
        Next
    End Sub

    ''' <summary>
    ''' Searches for every version of a specific Office application under the software HKEY_LOCAL_MACHINE register.
    ''' </summary>
    ''' <param name="name">name of the office application</param>
    ''' <returns>All versions of the specific office application</returns>
    Friend Function GetInstalledOfficeVersions(name As String) As IEnumerable(Of String)
        Dim result As New List(Of String)
        ' Both the native and the 32-bit registry views are read. A version present in both
        ' appears twice and is reduced by Distinct when added.
        SearchForOfficeApp("SOFTWARE\Microsoft\Office\", result, name)
        SearchForOfficeApp("SOFTWARE\WOW6432Node\Microsoft\Office\", result, name)
        Return New ReadOnlyCollection(Of String)(result)
    End Function

    ''' <summary>
    ''' Searches for every other application not Office that the user has mapped to a file extension. like .csv or .txt
    ''' </summary>
    ''' <param name="apps">Dictionary that holds the data</param>
    Private Sub AddInstalledAppsAndVersionsFromFileExtensions(apps As Dictionary(Of String, List(Of String)))
        Try
            TryAddInstalledAppsAndVersionsFromFileExtensions(apps)
        Catch ex As Exception
            Log.Error("Could not track installed spreadsheet applications by extension.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Helper Methods
    ''' </summary>
    ''' <param name="apps">Dictionary that holds the data</param>
    Private Sub TryAddInstalledAppsAndVersionsFromFileExtensions(apps As Dictionary(Of String, List(Of String)))
        ' Commands are de-duplicated before parsing, so extensions opened by the same command
        ' read that executable once.
        Dim appCalls = MakeDistinct(GetApplicationForFileExtensions(FileExtensionsToCheck))
        For Each appCall In appCalls
            Log.Trace("Found an app call: {0}", appCall)
            ' Expects a quoted executable. For example, "C:\App\calc.exe" "%1" splits into an
            ' empty part, the path, then the arguments. An unquoted command gives one part and
            ' is skipped.
            Dim parts = appCall.Split(""""c)
            If parts.Count >= 2 Then
                Dim exePath = parts(1)
                ' Commands naming a file that does not exist are skipped without logging.
                If _file.FileExists(exePath) Then AddNameAndVersionTo(apps, exePath)
            End If
        Next
    End Sub

    Private Sub AddNameAndVersionTo(apps As Dictionary(Of String, List(Of String)), exePath As String)
        Dim version As String = _file.GetProductVersion(exePath)
        Dim name = GetApplicationName(exePath)
        AddTo(apps, version, name)
    End Sub

    Private Function GetApplicationName(exePath As String) As String
        Dim name As String = _file.GetFileNameWithoutExtension(exePath)
        name = AdjustKnownApplicationsNames(name, exePath)
        Return name
    End Function

    ''' <summary>
    ''' Adjust the application name if it is part of the <see cref="ApplicationNameTranslator"/>.
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <param name="exePath"></param>
    ''' <returns></returns>
    Private Function AdjustKnownApplicationsNames(fileName As String, exePath As String) As String
        ' A name with no translation entry, or with no matching folder, is returned unchanged.
        Dim name As String = fileName
        Dim lookupName = fileName.ToUpperInvariant()
        If ApplicationNameTranslator.Contains(lookupName) Then
            Dim entry As ApplicationNameTranslationEntry = ApplicationNameTranslator(lookupName)
            ' Translations are tried in order, and the first whose folder text occurs in the
            ' path, ignoring case, wins. More specific folder parts must come first.
            For Each [option] In entry.Translations
                If exePath.ToUpperInvariant().Contains([option].PartOfFolderName.ToUpperInvariant()) Then
                    name = [option].ApplicatioNameForTracking
                    Exit For
                End If
            Next
        End If
        Return name
    End Function

    ''' <summary>
    ''' Adds product version to its Dictionary.
    ''' </summary>
    ''' <param name="apps">Dictionary that holds the data</param>
    ''' <param name="productVersion">The to-track product version.</param>
    ''' <param name="fileName">The to-track file name.</param>
    Private Shared Sub AddTo(apps As Dictionary(Of String, List(Of String)), productVersion As String, fileName As String)
        ' Upper-case keys merge case variants of one file name and match the Office keys.
        If Not apps.ContainsKey(fileName.ToUpperInvariant()) Then
            apps.Add(fileName.ToUpperInvariant(), New List(Of String))
        End If
        Dim ver As Version = Nothing
        ' Version.TryParse needs at least two parts. "16.0.4266.1001" is stored as "16.0",
        ' while "16" or free text is stored as given.
        If Version.TryParse(productVersion, ver) Then
            apps(fileName.ToUpperInvariant()).Add($"{ver.Major}.{ver.Minor}")
        Else
            apps(fileName.ToUpperInvariant()).Add(productVersion)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the order of first occurrence and drops repeated commands. The extension in Item1
    ''' is dropped.
    ''' </summary>
    Private Shared Function MakeDistinct(fileHandlers As IEnumerable(Of Tuple(Of String, String))) As List(Of String)
        Dim apps As New List(Of String)
        For Each handler In fileHandlers
            If apps.Contains(handler.Item2) Then Continue For
            apps.Add(handler.Item2)
        Next

        Return apps
    End Function

    ''' <summary>
    ''' Searches for every file extension's app that the user has maped to a file extension.
    ''' </summary>
    ''' <param name="extensions">Contains all to-track file extensions</param>
    ''' <returns>A list that holds every file extension and its app that it has mapped to.</returns>
    Friend Function GetApplicationForFileExtensions(extensions As IEnumerable(Of String)) As IEnumerable(Of Tuple(Of String, String))
        Dim apps As New List(Of Tuple(Of String, String))
        For Each extension In extensions
            ' The extension key's default value names the file type. That type's
            ' Shell\Open\Command default is the launch command.
            Using fileTypeKey = _registry.ClassesRootOpenSubkey(extension)
                ' Extensions that are not registered, or that have no file type, are skipped.
                If fileTypeKey Is Nothing Then Continue For
                Dim fileType = fileTypeKey.GetValue(Of String)("")
                If String.IsNullOrEmpty(fileType) Then Continue For
                Using fileTypeShellCommand = _registry.ClassesRootOpenSubkey(fileType)
                    If fileTypeShellCommand Is Nothing Then Continue For
                    Using commandKey = fileTypeShellCommand.OpenSubKey("Shell\Open\Command")
                        If commandKey Is Nothing Then Continue For
                        Dim defaultApp = commandKey.GetValue(Of String)("")
                        If defaultApp Is Nothing Then Continue For
                        Log.Debug("Application found in registry. Extension: {0}, Application: {1}", extension, defaultApp)
                        apps.Add(New Tuple(Of String, String)(extension, defaultApp))
                    End Using
                End Using
            End Using
        Next
        Return New ReadOnlyCollection(Of Tuple(Of String, String))(apps)
    End Function

    ''' <summary>
    ''' Serach for every Office application and its version under the specified software key of HKEY_LOCAL_MACHINE.
    ''' </summary>
    ''' <param name="softwareKey">Available software keys. For office just use the default one.</param>
    ''' <param name="result">The result list that holds every found office application version.</param>
    ''' <param name="officeAppName">Name of the office application (Excel, Word, Powerpoint, etc.)</param>
    Private Sub SearchForOfficeApp(softwareKey As String, result As List(Of String), officeAppName As String)
        ' A missing key, such as no 32-bit view, returns without adding anything.
        Using localKey = _registry.LocalMachineOpenSubkey(softwareKey)
            If localKey Is Nothing Then
                Return
            End If
            ' Expected layout is Office\<version>\<application>. For example,
            ' Office\16.0\Excel adds "16.0"; the version is the parent key's name.
            For Each subKeyName In localKey.GetSubKeyNames()
                Using subKey = localKey.OpenSubKey(subKeyName)
                    Dim subSubKeyNames = subKey.GetSubKeyNames
                    For Each subSubKeyName In subSubKeyNames
                        If subSubKeyName.ToUpperInvariant() = officeAppName Then
                            result.Add(subKeyName)
                            Log.Debug("Office App {0} found in registry: {1} (in {2}).", officeAppName, subKeyName, softwareKey)
                        End If
                    Next
                End Using
            Next
        End Using
    End Sub

End Class
