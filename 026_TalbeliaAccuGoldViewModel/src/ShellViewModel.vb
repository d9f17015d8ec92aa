' Coordinates the application's main window. It takes the shared model and the child view models
' from ViewModelLocator and exposes them for binding, together with the tab, simple/expert mode
' and unit state. It wires menu and toolbar commands either to its own handlers or to commands
' owned by the model. Most visibility properties derive from _selectedTab and _isSimpleModeActive,
' so the setters of those two re-raise the dependent property names. Unit choices are saved in
' My.Settings and applied by editing the shared StandardFormatFactory.UnitConverconversions table
' before asking the model to refresh. Toasts, dialogs and tab changes travel over the MVVM Light
' Messenger, and an update check starts in the background once the view reports it has loaded.
Imports Obdedex.LogWrapper
Imports Obdedex.BuildingBlocks.Licensing
Imports Obdedex.BuildingBlocks.DorbeLio

Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Units

Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports GalaSoft.MvvmLight.Messaging

''' <summary>
''' This is the master ViewModel of the application which manages the tab handling:
''' Switching, IsVisible...etc.
''' </summary>
Public NotInheritable Class ShellViewModel
    Inherits ViewModelBase
    Implements IDisposable

#Region "Member Variables"

    Public Const IsToastVisiblePN As String = "IsToastVisible"
    Public Const ToastTextPN As String = "ToastText"

    Private Shared ReadOnly Log As New Logger()

    ''' <summary>
    ''' WithEvents lets ModelProfileChanged and OnSelectedMeasurementChanged attach through Handles.
    ''' They attach as soon as GetInstances assigns the locator's model.
    ''' </summary>
    Private WithEvents _model As Model

    Private _measurementTabViewModel As MeasurementTabViewModel
    Private _deviceViewModel As DeviceViewModel
    Private _listTabViewModel As ListTabViewModel
    Private _messageErrorViewModel As Shell.MeasurementErrorViewModel
    Private _licenseInfo As LicenseInfoViewModel
    Private _commentsViewModel As Shell.CommentsViewModel
    Private _isSimpleModeActive As Boolean
    Private _selectedTab As Tab
    Private _commands As Commands
    Private _doseUnit As Shell.Unit = Shell.Unit.Gray
    Private _timeUnit As Shell.Unit = Shell.Unit.Second

    ' For update check
    Private _updater As VersionCheck
    Private _updaterCheckTimeAndDismiss As DateAndDismissChecker

    Private _toast As Toast.ToastBase

    Private _MainWindow As Windows.Window

    Private _disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Set only after CloseApplication has passed the save prompt. Shutdown reads it to tell a
    ''' completed close from a cancelled one.
    ''' </summary>
    Private _isClosing As Boolean

#End Region

#Region "Properties"

    Public Property MainWindow As Windows.Window
        Get
            Return _MainWindow
        End Get
        Set(value As Windows.Window)
            _MainWindow = value
        End Set
    End Property

    Public Property DoseUnit As Shell.Unit
        Get
            Return _doseUnit
        End Get
        Set(value As Shell.Unit)
            _doseUnit = value

            ' Stored as a Boolean, so any unit other than Gray is saved as False.
            ' RestoreUnitSetting maps False back to Röntgen.
            My.Settings.IsUnitSelectionSetToGray = (value = Shell.Unit.Gray)
            My.Settings.Save()
            RaisePropertyChanged("DoseUnit")
        End Set
    End Property

    Public Property TimeUnit As Shell.Unit
        Get
            Return _timeUnit
        End Get
        Set(value As Shell.Unit)
            _timeUnit = value

            My.Settings.TimeUnitSetting = value
            My.Settings.Save()
            RaisePropertyChanged("TimeUnit")
        End Set
    End Property

    Public ReadOnly Property DeviceViewModel As DeviceViewModel
        Get
            Return _deviceViewModel
        End Get
    End Property

    Public ReadOnly Property Model As Model
        Get
            Return _model
        End Get
    End Property

    Public ReadOnly Property MeasurementTabViewModel As MeasurementTabViewModel
        Get
            Return _measurementTabViewModel
        End Get
    End Property

    Public ReadOnly Property ListTabViewModel As ListTabViewModel
        Get
            Return _listTabViewModel
        End Get
    End Property

    Public ReadOnly Property MessageErrorViewModel As Shell.MeasurementErrorViewModel
        Get
            Return _messageErrorViewModel
        End Get
    End Property

    Public ReadOnly Property CommentsViewModel As Shell.CommentsViewModel
        Get
            Return _commentsViewModel
        End Get
    End Property


    Public Property IsSimpleModeActive() As Boolean
        Get
            Return _isSimpleModeActive
        End Get

        Set(ByVal value As Boolean)
            ' The early return means assigning the current value raises nothing, does not reset
            ' the tab and does not write settings. Because the field defaults to False, restoring
            ' a saved False during construction is a no-op.
            If value = _isSimpleModeActive Then
                Return
            End If

            _isSimpleModeActive = value
            RaisePropertyChanged("IsSimpleModeActive")
            RaisePropertyChanged("QuicklistVisibility")
            RaisePropertyChanged("TabAndProfileSwitchVisibility")
            RaisePropertyChanged("DeviceBarVisibility")
            RaisePropertyChanged("CommentVisibility")

            ' Simple mode always shows the Measure tab. Leaving simple mode also lands on Measure,
            ' because the setter resets the tab either way.
            SelectedTab = Tab.Measure

            My.Settings.IsSimpleModeEnabled = value
            My.Settings.Save()
        End Set
    End Property

    Public Property SelectedTab() As Tab
        Get
            Return _selectedTab
        End Get
        Set(ByVal value As Tab)

            ' In simple mode any requested tab is forced to Measure. For example, ListTabClick
            ' while simple mode is on still leaves _selectedTab at Measure.
            If _isSimpleModeActive Then
                _selectedTab = Tab.Measure
            Else
                _selectedTab = value
            End If

            ' Every notification fires on each assignment, even when the tab does not change,
            ' because the setter has no equality check.
            RaisePropertyChanged("QuickListVisibility")
            RaisePropertyChanged("TabAndProfileSwitchVisibility")
            RaisePropertyChanged("ProfileSwitchVisibility")
            RaisePropertyChanged("MatrixFormatCustomizationVisibility")
            RaisePropertyChanged("DeviceBarVisibility")
            RaisePropertyChanged("CommentVisibility")
            RaisePropertyChanged("SelectedTab")
            RaisePropertyChanged("IsInListTab")

            ' Listeners receive the tab actually stored, which in simple mode is Measure rather
            ' than the requested value.
            Messenger.Default.Send(New Messages.TabNavigationMessage(Me, _selectedTab))
        End Set
    End Property

    ''' <summary>
    ''' ShutdownVisibility and CloseVisibility are exact opposites. On Windows Embedded Standard
    ''' only the shutdown button shows, and elsewhere only the close button shows.
    ''' </summary>
    Public ReadOnly Property ShutdownVisibility As Windows.Visibility
        Get
            If WindowsVersion.IsWindowsEmbeddedStandard Then
                Return Windows.Visibility.Visible
            Else
                Return Windows.Visibility.Collapsed
            End If
        End Get
    End Property

    Public ReadOnly Property CloseVisibility As Windows.Visibility
        Get
            If WindowsVersion.IsWindowsEmbeddedStandard Then
                Return Windows.Visibility.Collapsed
            Else
                Return Windows.Visibility.Visible
            End If
        End Get
    End Property

    Public ReadOnly Property TabAndProfileSwitchVisibility() As Windows.Visibility
        Get
            Return IIf(_isSimpleModeActive = False, Windows.Visibility.Visible, Windows.Visibility.Collapsed)
        End Get
    End Property

    Public ReadOnly Property ProfileSwitchVisibility() As Windows.Visibility
        Get
            Return IIf(_selectedTab = Tab.Measure, Windows.Visibility.Visible, Windows.Visibility.Collapsed)
        End Get
    End Property

    Public ReadOnly Property MatrixFormatCustomizationVisibility() As Windows.Visibility
        Get
            ' Needs both the Measure tab and a profile that allows customization.
            ' ModelProfileChanged re-raises this property so that bindings re-read it when the
            ' profile changes.
            Dim isEditable = _selectedTab = Tab.Measure AndAlso _measurementTabViewModel.IsProfileCustomizationEnabled
            Return IIf(isEditable, Windows.Visibility.Visible, Windows.Visibility.Collapsed)
        End Get
    End Property

    Public ReadOnly Property DeviceBarVisibility() As Windows.Visibility
        Get
            Return Windows.Visibility.Visible
        End Get
    End Property

    Public ReadOnly Property CommentVisibility() As Windows.Visibility
        Get
            Return IIf(_selectedTab <> Tab.List, Windows.Visibility.Visible, Windows.Visibility.Collapsed)
        End Get
    End Property

    Public ReadOnly Property QuickListVisibility() As Windows.Visibility
        Get
            Return IIf(_selectedTab <> Tab.List, Windows.Visibility.Visible, Windows.Visibility.Collapsed)
        End Get
    End Property

    Private Sub ModelProfileChanged(sender As Object, e As ViewingProfileEventArgs) _
        Handles _model.ProfileChanged

        ' The profile decides IsProfileCustomizationEnabled, which is one input of
        ' MatrixFormatCustomizationVisibility.
        RaisePropertyChanged("MatrixFormatCustomizationVisibility")
    End Sub

    Private Sub OnSelectedMeasurementChanged() _
        Handles _model.SelectedMeasurementChanged

        RaisePropertyChanged("QuickListVisibility")

    End Sub

    Public ReadOnly Property IsInListTab As Boolean
        Get
            Return _selectedTab = Tab.List
        End Get
    End Property

    Public ReadOnly Property Commands As Commands
        Get
            Return _commands
        End Get
    End Property

    Public Property Toast As Toast.ToastBase
        Get
            Return _toast
        End Get
        Set(ByVal value As Toast.ToastBase)
            _toast = value
            RaisePropertyChanged("Toast")
        End Set
    End Property

#End Region

#Region "Initialization"

    ''' <summary>
    ''' The order matters. GetInstances must run before InitCommands, which reads _model and
    ''' _licenseInfo. It must also run before RestoreSettings, whose unit setters call
    ''' _model.RefreshEverything.
    ''' </summary>
    Public Sub New()
        SetDispatcherThreadName()
        SelectedTab = Tab.Measure
        ' Starts with an empty auto-hiding toast so that Toast is never Nothing before the first
        ' ShowToastMessage arrives.
        Toast = New Toast.ToastInfo("", Toast.ToastClosingMode.AutoHide())
        InitMessaging()
        GetInstances()
        InitCommands()
        RestoreSettings()
    End Sub

    Private Sub OnViewLoaded()
        _model.OnViewLoaded()
        _measurementTabViewModel.OnViewLoaded()
        CheckForUpdates()
    End Sub

    Private Shared Sub SetDispatcherThreadName()

        Dim dispatcher = Measurement.UIDispatcherLocator.UIDispatcher

        ' A .NET thread name can be set only once, so the name is assigned only when the
        ' dispatcher thread has none yet.
        If String.IsNullOrEmpty(dispatcher.Thread.Name) Then
            Log.Trace("Setting dispatcher thread name")
            dispatcher.Thread.Name = "UI"
        End If

    End Sub

    Private Sub InitMessaging()
        ' Any component can show or hide the shell's toast by sending these messages, without
        ' holding a reference to this view model.
        Messenger.Default.Register(Of Messages.ShowToastMessage)(Me, AddressOf OnShowToast)
        Messenger.Default.Register(Of Messages.HideToastMessage)(Me, AddressOf OnHideToast)
    End Sub

    Private Sub OnShowToast(msg As Messages.ShowToastMessage)
        ' Each incoming toast replaces the current one. The Toast setter raises the change
        ' notification before Show is called.
        Toast = msg.Toast
        Toast.Show()
    End Sub

    Private Sub OnHideToast(msg As Messages.HideToastMessage)
        If Toast IsNot Nothing Then
            Toast.Hide()
        End If
    End Sub

    Private Sub GetInstances()
        _measurementTabViewModel = ViewModelLocator.MeasurementTabViewModel
        _listTabViewModel = ViewModelLocator.ListTabViewModel
        _deviceViewModel = ViewModelLocator.DeviceViewModel
        _model = ViewModelLocator.Model
        _messageErrorViewModel = ViewModelLocator.MeasurementErrorViewModel
        _licenseInfo = ViewModelLocator.LicenseInfoViewModel

        ' Unlike the other child view models, the comments view model is created here from the
        ' model and its device rather than taken from the locator.
        _commentsViewModel = New Shell.CommentsViewModel(_model, _model.Device)
    End Sub

    Private Sub InitCommands()
        _commands = New Commands()

        With Commands
            .MeasureTabClick = New RelayCommand(Sub() SelectedTab = Tab.Measure)
            .ListTabClick = New RelayCommand(Sub() SelectedTab = Tab.List)
            .WaveTabClick = New RelayCommand(Sub() SelectedTab = Tab.Wave)

            ' Session and export commands are the model's own instances, so their CanExecute logic
            ' stays with the model.
            .NewSession = _model.NewSessionCommand
            .OpenSession = _model.OpenSessionCommand
            .SaveSessionAs = _model.SaveSessionAsCommand
            .SaveSession = _model.SaveSessionCommand
            .ImportSession = _model.ImportSessionCommand
            .ExportSessionToClipboard = _model.ExportCsvWaveCommand
            .ExportSessionToExcel = _model.ExportSessionToExcelCommand

            ' Each mode command is enabled only when switching would change the mode.
            .SimpleView = New RelayCommand(Sub() IsSimpleModeActive = True, Function() Not IsSimpleModeActive)
            .ExpertView = New RelayCommand(Sub() IsSimpleModeActive = False, Function() IsSimpleModeActive)

            .MatrixView = New RelayCommand(AddressOf OnShowMatrixView)
            .Settings = New RelayCommand(Sub() Throw New NotImplementedException())
            .Close = New RelayCommand(AddressOf CloseApplication)
            .Shutdown = New RelayCommand(AddressOf Shutdown)
            .About = New RelayCommand(Sub() OnShowVersionInfo())

            ' CanImportLicense serves as CanExecute, so importing is disabled while the device is
            ' measuring.
            .ImportLicense = New RelayCommand(AddressOf ImportLicenseFile, Function() CanImportLicense)

            .DoseUnitGray = New RelayCommand(AddressOf SetDoseUnitGray)
            .DoseUnitRöntgen = New RelayCommand(AddressOf SetDoseUnitRöntgen)

            .TimeUnitSecond = New RelayCommand(AddressOf SetTimeUnitSecond)
            .TimeUnitMinute = New RelayCommand(AddressOf SetTimeUnitMinute)
            .TimeUnitHour = New RelayCommand(AddressOf SetTimeUnitHour)

            .ShowLicenseInformation = _licenseInfo.ShowLicenseInfoCommand

            .SlideCommentsIntoView = New RelayCommand(Sub() SlideCommentsIntoView())
            .SlideCommentsOutOfView = New RelayCommand(Sub() SlideCommentsOutOfView())

            .CheckForUnsavedBackups = New RelayCommand(Sub() _model.InitBackupSaverAndCheckForUnsavedMeasurements())

            .ViewLoaded = New RelayCommand(Sub() OnViewLoaded())

            .OpenUpgradeLink = New RelayCommand(Sub()
                                                    Dim updateCheck As New Dialogs.UpdateCheck()
                                                    updateCheck.OnOpenSoftwareUpgradeLink()
                                                End Sub)
        End With

    End Sub

    Private Sub CloseApplication()

        ' A False result from the model stops the close and leaves _isClosing unset, which
        ' Shutdown relies on.
        If Not _model.AskForStudySavingIfNecessary() Then
            Return
        End If

        ' A failure to disconnect is caught, so profiles and settings are still saved and the
        ' application still exits.
        Try
            _deviceViewModel.Disconnect()
        Catch ex As Exception

        End Try

        SaveProfiles()
        My.Settings.Save()
        _isClosing = True
        ' _isClosing is set before Application.Shutdown so that it is already True when control
        ' returns to the caller.
        Windows.Application.Current.Shutdown()

    End Sub

    Private Sub SaveProfiles()
        ' Profiles can be Nothing, in which case there is nothing to save.
        If _measurementTabViewModel.Profiles IsNot Nothing Then
            _measurementTabViewModel.Profiles.SaveProfiles()
        End If
    End Sub

    Private Shared Sub OnShowVersionInfo()
        Messenger.Default.Send(New Messages.ShowApplicationInfoDialogMessage())
    End Sub

    Public ReadOnly Property CanImportLicense() As Boolean
        Get
            Return Not _model.IsDeviceMeasuring
        End Get
    End Property

    Private Sub ImportLicenseFile()

        Dim licenseStore = ViewModelLocator.LicenseStore
        ' The import goes through the device view model, since licenses are tied to the connected
        ' device.
        Dim action As New LicenseImportAction(_deviceViewModel, licenseStore)

        action.ImportLicense()

    End Sub

    Private Sub SetDoseUnitRöntgen()
        DoseUnit = Shell.Unit.Röntgen
        ' Adding the Röntgen conversion makes the formatters convert gray values on display. The
        ' refresh that follows redraws values already shown.
        StandardFormatFactory.UnitConverconversions.AddOrSet(StandardConversionUnits.Röntgen)
        _model.RefreshEverything()
    End Sub

    Private Sub SetDoseUnitGray()
        DoseUnit = Shell.Unit.Gray

        ' Gray is the native unit, so selecting it removes any conversion from Gray instead of
        ' adding one.
        If StandardFormatFactory.UnitConverconversions.ContainsKey(StandardUnits.Gray) Then
            StandardFormatFactory.UnitConverconversions.RemoveEntriesForOriginalUnit(StandardUnits.Gray)
        End If

        _model.RefreshEverything()
    End Sub

    Private Sub SetTimeUnitSecond()
        TimeUnit = Shell.Unit.Second
        ' Seconds are the native time unit, so conversions from Second are removed rather than
        ' added.
        If StandardFormatFactory.UnitConverconversions.ContainsKey(StandardUnits.Second) Then
            StandardFormatFactory.UnitConverconversions.RemoveEntriesForOriginalUnit(StandardUnits.Second)
        End If
        _model.RefreshEverything()
    End Sub

    Private Sub SetTimeUnitMinute()
        TimeUnit = Shell.Unit.Minute
        ' Minute and hour both install a conversion whose original unit is Second. Selecting
        ' Second removes it again.
        StandardFormatFactory.UnitConverconversions.AddOrSet(StandardConversionUnits.SecondToMinute)
        _model.RefreshEverything()
    End Sub

    Private Sub SetTimeUnitHour()
        TimeUnit = Shell.Unit.Hour
        StandardFormatFactory.UnitConverconversions.AddOrSet(StandardConversionUnits.SecondToHour)
        _model.RefreshEverything()
    End Sub


    Private Shared Sub OnShowMatrixView()
        Messenger.Default.Send(New Messages.ShowOrActivateMatrixViewMessage())
    End Sub

    Private Sub Shutdown()

        Const windowsShutdown As String = "C:\Windows\system32\shutdown.exe"
        ' When the system shutdown executable is missing, the command does nothing at all, not
        ' even closing the application.
        If Not IO.File.Exists(windowsShutdown) Then
            Exit Sub
        End If

        ' The normal close path saves the study, profiles and settings first, and the OS
        ' shutdown starts only when the user did not cancel.
        CloseApplication()
        ' _isClosing stays False when the user cancels the save prompt, so the operating system is
        ' not shut down in that case.
        If Not _isClosing Then
            Exit Sub
        End If

        Dim shutdownProc As New Process()

        With shutdownProc.StartInfo
            .FileName = windowsShutdown
            .Arguments = "/s /t 0"     '/s to shutdown and /t to time 0 sec
        End With
        shutdownProc.Start()

    End Sub

#End Region

#Region "Update check"

    Private Sub CheckForUpdates()
        ' Runs on a thread-pool task so that the network check does not block the UI thread that
        ' raised ViewLoaded.
        Task.Factory.StartNew(AddressOf CheckForUpdatesAsync)
    End Sub

    Private Sub CheckForUpdatesAsync()
        Try
            ' Waits one second after the view has loaded before the check starts.
            Threading.Thread.Sleep(1000)

            InitUpdater()

            Dim UserRight = New VerifyUserRights()

            ' Checks at most once every five days and only when the update service reports Online.
            ' Otherwise the method ends quietly.
            If _updaterCheckTimeAndDismiss.IsLastCheckMoreThanDaysAgo(5) Then
                If _updater.IsOnline() = OnlineStates.Online Then
                    CheckForNewerVersion()
                End If
            End If


        Catch ex As Exception
            ' Any failure, including being offline in an unexpected way, is only logged at Info
            ' level and never reaches the user.
            Log.InfoException("Update check failed", ex)
        End Try
    End Sub

    Private Sub InitUpdater()
        _updaterCheckTimeAndDismiss = New DateAndDismissChecker()

        _updater = New VersionCheck("4094081")
    End Sub

    Private Sub CheckForNewerVersion()

        ' The running assembly's version is what gets compared with the latest published version.
        Dim exeVersion As Version = Reflection.Assembly.GetExecutingAssembly().GetName().Version

        _updater.GetLatestVersion()

        ' A version the user declined with No is never offered again, even if it is newer.
        If Not _updaterCheckTimeAndDismiss.IsVersionDismissed(_updater.LatestVersionInfo.Version) Then
            If _updater.IsNewerVersionAvailable(exeVersion) Then
                ' Create message
                CreateAndSendMessageBox()
            End If
        End If

        ' The date is stored only after the version check succeeds. If GetLatestVersion throws,
        ' the next launch tries again instead of waiting five days.
        _updaterCheckTimeAndDismiss.SetLastCheckDateToNow()
        _updaterCheckTimeAndDismiss.SaveSettings()

    End Sub

    Private Sub CreateAndSendMessageBox()
        ' Create a message
        Dim message = New Messages.ShowMessageboxMessage(
            String.Format(My.Resources.ViewModelResources.UpdateAvailable_Body,
            Me._updater.LatestVersionInfo.Version),
            MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Information,
            My.Resources.ViewModelResources.UpdateAvailable_Title,
            AddressOf CheckForUpdatesAsyncResult
        )
        ' Sent from the background task. CheckForUpdatesAsyncResult runs with the button the user
        ' picks.
        Messenger.Default.Send(message)
    End Sub

    Private Sub CheckForUpdatesAsyncResult(result As MsgBoxResult)

        Select Case result
            ' Yes opens the download link. No records the version as dismissed. Cancel and any
            ' other result change nothing, so the prompt can return after the next five-day check.
            Case MsgBoxResult.Yes
                ' Open update link
                Dim updateCheck As New Dialogs.UpdateCheck()
                updateCheck.OnOpenSoftwareUpdateLink()
            Case MsgBoxResult.Cancel

            Case MsgBoxResult.No
                Me._updaterCheckTimeAndDismiss.AddToDismiss(
                    _updater.LatestVersionInfo.Version)
            Case Else

        End Select

    End Sub


#End Region

#Region "Settings"

    Private Sub RestoreSettings()
        ' Restores the mode first. Through its setter this also forces the Measure tab when simple
        ' mode was saved.
        IsSimpleModeActive = My.Settings.IsSimpleModeEnabled
        RestoreUnitSetting()
        RestoreTimeSettings()
    End Sub

    Private Sub RestoreTimeSettings()
        ' A saved value other than Second, Minute or Hour matches no case, leaving the default
        ' Second with no conversion applied.
        Select Case DirectCast(My.Settings.TimeUnitSetting, Shell.Unit)

            Case Shell.Unit.Second
                SetTimeUnitSecond()

            Case Shell.Unit.Minute
                SetTimeUnitMinute()

            Case Shell.Unit.Hour
                SetTimeUnitHour()
        End Select
    End Sub

    Private Sub RestoreUnitSetting()

        ' Calls the Set methods instead of assigning the fields, so the conversion table and the
        ' model match the restored units.
        If My.Settings.IsUnitSelectionSetToGray Then
            SetDoseUnitGray()
        Else
            SetDoseUnitRöntgen()
        End If

    End Sub

#End Region

    Protected Sub Dispose(disposing As Boolean)
        If Not Me._disposedValue Then
            If disposing Then
                ' Only the updater is released here. _disposedValue makes repeated calls harmless.
                If _updater IsNot Nothing Then _updater.Dispose()
            End If
        End If
        Me._disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


    ''' <summary>
    ''' The comments panel is slid in and out by whatever view listens for these messages.
    ''' </summary>
    Private Shared Sub SlideCommentsIntoView()
        Messenger.Default.Send(New Messages.SlideCommentsIntoView())
    End Sub

    Private Shared Sub SlideCommentsOutOfView()
        Messenger.Default.Send(New Messages.SlideCommentsOutOfView())
    End Sub
End Class

''' <summary>
''' Carries a single measurement as an event payload. The measurement is fixed at construction and
''' exposed read-only.
''' </summary>
Public Class SingleMeasurementEventArgs
    Inherits EventArgs

    Private _measurement As Measurement.SingleMeasurement
    Public ReadOnly Property Measurement As Measurement.SingleMeasurement
        Get
            Return _measurement
        End Get
    End Property

    Public Sub New(singleMeasurement As Measurement.SingleMeasurement)
        _measurement = singleMeasurement
    End Sub
End Class
