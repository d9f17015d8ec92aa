' Hosts the application's main WPF window and turns MVVM Light messages into window actions:
' opening and closing modal dialogs, the start and profile menu flyouts, the busy overlay, message
' boxes and a separate matrix window. The constructor registers the message handlers. Most
' handlers push their UI work through the dispatcher helper, close any earlier instance of the
' same dialog, and create a new one owned by this window only while the window is loaded and
' visible. Each dialog kind has its own field so that a matching close message can find and close
' it. Companion mode is coordinated by an about-to-change/changed message pair and the
' StateChanged handler, which share flags and a saved window rectangle, while MahApps.Metro
' accents are switched so the window commands follow the current mode.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports Talbelia.AccuGold.UI.Controls.Profiles
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports GalaSoft.MvvmLight.Messaging
Imports MahApps.Metro
Imports Talbelia.AccuGold.ViewModel.Messages

<CLSCompliant(False)>
Public Class MainWindow
#Region "CONSTRUCTORS AND DESTRUCTORS"
    ''' <summary>
    ''' Order matters here. InitializeComponent runs first so the named flyouts and window resources
    ''' exist. Messaging is registered next, and only then is the view model locator looked up among
    ''' the resources this window can reach.
    ''' </summary>
    Sub New()
        ' Initialisierung der Hauptfensterkomponente
        InitializeComponent()
        InitMessaging()
        ' TryFindResource and TryCast both give Nothing instead of throwing when the key is
        ' missing or holds another type; in that case companion manager setup and the blue palette
        ' swap are both skipped.
        _viewModelLocator = TryCast(TryFindResource("ViewModelLocator"), ViewModelLocator)
        If _viewModelLocator IsNot Nothing Then
            _viewModelLocator.WindowCompanionManager.Initialize(Me)

            If _viewModelLocator.Features.IsBlueThemeFeatureEnabled Then
                ' Overwrites the Color of the shared application-level brushes in place instead of
                ' replacing the resource entries, so elements already using these brushes switch
                ' to the blue palette. This needs the brushes to be modifiable, since setting
                ' Color on a frozen brush throws. Because it runs before Loaded,
                ' InitWindowThemeStyle later copies the blue primary colour into the title brush.
                CType(Application.Current.Resources("AccuGoldMainPrimary"), SolidColorBrush).Color = CType(Application.Current.Resources("BluePrimary"), Color)
                CType(Application.Current.Resources("AccuGoldMainSecondary"), SolidColorBrush).Color = CType(Application.Current.Resources("BlueSecondary"), Color)
                CType(Application.Current.Resources("AccuGoldMainSecondaryOverlay"), SolidColorBrush).Color = CType(Application.Current.Resources("BlueSecondaryOverlay"), Color)
                CType(Application.Current.Resources("AccuGoldMainAccent1"), SolidColorBrush).Color = CType(Application.Current.Resources("BlueAccent1"), Color)
            End If
        End If
        ' Most message handlers below marshal their UI work through this helper, so a message may
        ' be sent from any thread.
        _dispatcher = New DispatcherHelper
    End Sub
#End Region
#Region "PRIVATE PROPERTIES"
    ''' <summary>
    ''' Main window is valid when loaded and visible, and not null reference
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>This is to protect against attempting to put up dialogs when the Main window is closing, etc. which can 
    ''' cause nasty UI behavior. IMHO once menu button disabled if application is closing, the IsValid suspenders can go away.</remarks>
    Private ReadOnly Property IsMainWindowValid As Boolean
        Get
            ' WPF throws when a dialog's Owner is set to a window that has not been shown yet, so
            ' each dialog created with Owner = Me is guarded by this check.
            Return (Me IsNot Nothing) AndAlso IsLoaded AndAlso IsVisible
        End Get
    End Property
#End Region
#Region "PRIVATE CONSTANTS AND VARIABLES"
    ''' <summary>
    ''' Modeless, unowned window that is reused across ShowMatrixWindowMessage requests until it has
    ''' been closed.
    ''' </summary>
    Private _matrixWindow As MatrixWindow
    ''' <summary>
    ''' True while the last WindowCompanionModeChangedMessage reported that companion mode is on.
    ''' </summary>
    Private _isInCompanionMode As Boolean
    ''' <summary>
    ''' Set when maximizing or minimizing forced the window out of companion mode, so that returning
    ''' to the normal state can switch it back on.
    ''' </summary>
    Private _wasInCompanionModeBeforeResize As Boolean
    ''' <summary>
    ''' Window bounds saved when companion mode is entered, in the order Top, Left, Width, Height.
    ''' They are restored when companion mode ends and are never cleared afterwards.
    ''' </summary>
    Private _windowPositionBeforeCompanionMode As Tuple(Of Double, Double, Double, Double)
    ''' <summary>
    ''' True between the about-to-change and changed messages. It stops the StateChanged logic, so
    ''' that state changes made by the mode switch itself do not trigger another toggle.
    ''' </summary>
    Private _isCompanionModeTransitionGoingOn As Boolean
    ''' <summary>
    ''' Each dialog field from here on holds the latest instance of its kind, so that a later show
    ''' or close message can close it and at most one of each kind is kept open.
    ''' </summary>
    Private _updateAvailableDialog As AutoUpdateAvailableDialog
    Private _connectionManagementDialog As ConnectionManagementDialog
    Private _toastDialog As ToastDialog
    Private _busyDialog As BusyDialog
    Private _measuringSettingsDialog As MeasuringSettingsDialog
    Private _deviceDashboardDialog As DeviceDashboardDialog
    Private _journalDialog As JournalDialog
    Private _waveDownloadProgressDialog As WaveDownloadProgressDialog
    Private _usageStatisticsDialog As UsageStatisticsDialog
    Private _activationWizard As ActivationWizard
    Private _reanalyzeDialog As ReanalyzeWizard
    Private _aboutDialog As AboutDialog
    Private _shareRawSessionDialog As ShareRawSessionDialog
    Private _settingsDialog As SettingsDialog
    Private _installationErrorDialog As InstallationErrorDialog
    Private _touchLibraryUpdateDialog As TouchLibraryUpdateDialog
    Private ReadOnly _viewModelLocator As ViewModelLocator
    Private ReadOnly _dispatcher As IAmADispatcherHelper
#End Region
#Region "MESSAGING"
    ''' <summary>
    ''' Registers this instance for receiving messages.
    ''' </summary>
    Private Sub InitMessaging()
        ' Each registration ties a message type to a handler, with this window as the recipient.
        ' Several message types can share one handler, as the three outdated library and firmware
        ' messages at the end do.
        Messenger.Default.Register(Of ShowMatrixWindowMessage)(Me, AddressOf OnShowMatrixWindow)
        ' The lambdas adapt handlers that take no message to the one-argument signature that
        ' Register expects.
        Messenger.Default.Register(Of CloseMenuMessage)(Me, Sub(s) OnCloseMenu())
        Messenger.Default.Register(Of ShowMenuMessage)(Me, AddressOf OnShowMenu)
        Messenger.Default.Register(Of Navigation.ShowMessageBoxMessage)(Me, AddressOf OnShowMessageBox)
        Messenger.Default.Register(Of ShowWaitCursorMessage)(Me, AddressOf OnShowWaitCursor)
        Messenger.Default.Register(Of HideWaitCursorMessage)(Me, AddressOf OnHideWaitCursor)
        Messenger.Default.Register(Of BringMainWindowIntoViewMessage)(Me, Sub(s) OnBringMainWindowIntoView())
        Messenger.Default.Register(Of CloseWelcomeScreenMessage)(Me, AddressOf OnCloseWelcomeScreen)
        Messenger.Default.Register(Of ShowWaveDownloadProgressMessage)(Me, AddressOf OnShowWaveDownloadProgressMessage)
        Messenger.Default.Register(Of CloseWaveDownloadProgressMessage)(Me, AddressOf OnCloseWaveDownloadProgressMessage)
        Messenger.Default.Register(Of ShowUsageStatisticsDialogMessage)(Me, AddressOf OnShowUsageStatisticsDialog)
        Messenger.Default.Register(Of ShowActivationWizardMessage)(Me, AddressOf OnShowActivationWizard)
        Messenger.Default.Register(Of WindowCompanionModeChangedMessage)(Me, AddressOf OnWindowCompanionModeChanged)
        Messenger.Default.Register(Of WindowCompanionModeAboutToChangeMessage)(Me, AddressOf OnWindowCompanionModeAboutToChange)
        Messenger.Default.Register(Of ShowProfileLibraryMessage)(Me, AddressOf OnShowProfileLibraryTab)
        Messenger.Default.Register(Of ShowManualSettingsMessage)(Me, AddressOf OnShowManualSettingsTab)
        Messenger.Default.Register(Of ShowProfileFavoritesMessage)(Me, AddressOf ShowProfileFavoritesTab)
        Messenger.Default.Register(Of GoToMeasuringSettingProfileLibraryTabMessage)(Me, AddressOf GoToProfileLibraryTab)
        Messenger.Default.Register(Of ShowConnectionManagementMenuMessage)(Me, AddressOf OnShowConnectionManagementDialog)
        Messenger.Default.Register(Of ShowReanalyzeDialogMessage)(Me, AddressOf OnShowReanalyzeDialog)
        Messenger.Default.Register(Of ShowJournalDialogMessage)(Me, AddressOf OnShowJournalDialog)
        Messenger.Default.Register(Of CloseJournalDialogMessage)(Me, AddressOf OnCloseJournalDialog)
        Messenger.Default.Register(Of ShowAboutDialogMessage)(Me, AddressOf OnShowAboutDialog)
        Messenger.Default.Register(Of ShowShareRawSessionDialogMessage)(Me, AddressOf OnShowShareRawSessionDialog)
        Messenger.Default.Register(Of CloseShareRawSessionDialogMessage)(Me, AddressOf OnCloseShareRawSessionDialog)
        Messenger.Default.Register(Of ShowToastMessage)(Me, AddressOf OnShowToast)
        Messenger.Default.Register(Of CloseToastMessage)(Me, AddressOf OnCloseToast)
        Messenger.Default.Register(Of CloseMeasuringSettingsDialogMessage)(Me, AddressOf OnCloseMeasuringSettingsDialog)
        Messenger.Default.Register(Of ShowSettingsMenuMessage)(Me, AddressOf OnShowSettingsDialog)
        Messenger.Default.Register(Of CloseConnectionManagementDialogMessage)(Me, AddressOf OnCloseConnectionManagementDialog)
        Messenger.Default.Register(Of ShowDeviceDashboardDialogMessage)(Me, AddressOf OnShowDeviceDashboardDialog)
        Messenger.Default.Register(Of CloseDeviceDashboardDialogMessage)(Me, AddressOf OnCloseDeviceDashboardDialog)
        Messenger.Default.Register(Of ShowUpdateAvailableMessage)(Me, AddressOf OnShowUpdateAvailableDialog)
        Messenger.Default.Register(Of ShowProfileMenuMessage)(Me, AddressOf ToggleProfileMenu)
        Messenger.Default.Register(Of InstallationErrorDetectedMessage)(Me, Sub(s) ShowInstallationErrorDialog())
        Messenger.Default.Register(Of LocalProfileLibraryOutdatedMessage)(Me, Sub(s) ShowTouchLibraryUpdateDialog())
        Messenger.Default.Register(Of YukonDeviceFirmwareOutdatedMessage)(Me, Sub(s) ShowTouchLibraryUpdateDialog())
        Messenger.Default.Register(Of YukonDeviceProfileLibraryOutdatedMessage)(Me, Sub(s) ShowTouchLibraryUpdateDialog())

    End Sub
    Private Sub OnShowMenu(ByVal message As ShowMenuMessage)
        ' The refresh request goes out before the flyout is opened, so listeners have handled it
        ' by the time the menu appears.
        Messenger.Default.Send(New RequestTrialStatusRefreshMessage)
        ' The flyout property is set on the UI thread whatever thread the message arrived on.
        _dispatcher.CheckBeginInvokeOnUI(Sub() StartMenuFlyout.IsOpen = True)
    End Sub
    Private Sub OnCloseMenu()
        _dispatcher.CheckBeginInvokeOnUI(Sub() StartMenuFlyout.IsOpen = False)
    End Sub
    Private Sub ToggleProfileMenu(msg As ShowProfileMenuMessage)
        ' The view model is built only the first time, or when some other kind of DataContext is
        ' set. Later messages reuse it, so their ProfileCollection and SelectedPair are not
        ' applied.
        If ProfileMenuFlyout.DataContext Is Nothing OrElse Not (TypeOf ProfileMenuFlyout.DataContext Is ViewModels.ProfileMenuViewModel) Then
            ProfileMenuFlyout.DataContext = New ViewModels.ProfileMenuViewModel(msg.ProfileCollection, msg.SelectedPair)
        End If

        ' While subscribed, finishing the close sends DisableProfileEditMessage.
        ProfileMenuFlyout.IsOpen = Not ProfileMenuFlyout.IsOpen
        ' The ClosingFinished subscription is added on each toggle that opens the flyout and
        ' removed on each toggle that closes it.
        If ProfileMenuFlyout.IsOpen Then
            AddHandler ProfileMenuFlyout.ClosingFinished, AddressOf OnProfileMenuFlyoutClosing
        Else
            RemoveHandler ProfileMenuFlyout.ClosingFinished, AddressOf OnProfileMenuFlyoutClosing
        End If
    End Sub
    ''' <summary>
    ''' Despite its name, this handler is attached to ClosingFinished, so it runs once the flyout
    ''' has finished closing.
    ''' </summary>
    Private Sub OnProfileMenuFlyoutClosing(sender As Object, e As RoutedEventArgs)
        Messenger.Default.Send(New DisableProfileEditMessage())
    End Sub
    Private Shared Sub MainWindowClosing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        'close all profile open and pending save
        Messenger.Default.Send(New SaveProfilesMessage)
        ' Open and pending profiles are saved first; then any listener can veto the close by
        ' invoking the callback with True. The veto works only if the callback runs before Send
        ' returns, because WPF reads Cancel when the Closing handler finishes.
        Messenger.Default.Send(New ApplicationIsAboutToCloseMessage(Sub(cannotClose As Boolean) If cannotClose Then e.Cancel = True))
    End Sub
    Private Sub OnShowWaitCursor(ByVal message As ShowWaitCursorMessage)
        _dispatcher.CheckBeginInvokeOnUI(Sub()
                                             ' OverrideCursor applies to the whole application,
                                             ' and disabling the window blocks input until
                                             ' HideWaitCursorMessage enables it again.
                                             Mouse.OverrideCursor = Cursors.Wait
                                             IsEnabled = False
                                             ' A repeated wait message replaces the previous busy
                                             ' dialog instead of stacking a second one.
                                             If _busyDialog IsNot Nothing Then
                                                 _busyDialog.Close()
                                             End If
                                             _busyDialog = Nothing

                                             If IsMainWindowValid Then
                                                 _busyDialog = New BusyDialog With {.Owner = Me}
                                                 ' The key string is assigned as the visible text
                                                 ' with no lookup; a null or empty key leaves the
                                                 ' dialog's default text in place.
                                                 If Not String.IsNullOrEmpty(message.MessageResourceKey) Then
                                                     _busyDialog.BusyText.Text = message.MessageResourceKey
                                                 End If
                                                 ' Show is modeless, so this lambda returns at once
                                                 ' and the overlay stays until the hide message. This
                                                 ' differs from the ShowDialog calls elsewhere, which
                                                 ' block until their dialog closes.
                                                 _busyDialog.Show()
                                             End If
                                         End Sub)
    End Sub
    ''' <summary>
    ''' Undoes OnShowWaitCursor. The closed busy dialog stays referenced in its field until the next
    ''' wait message replaces it.
    ''' </summary>
    Private Sub OnHideWaitCursor(ByVal message As HideWaitCursorMessage)
        _dispatcher.CheckBeginInvokeOnUI(Sub()
                                             Mouse.OverrideCursor = Nothing
                                             IsEnabled = True
                                             If _busyDialog IsNot Nothing Then
                                                 _busyDialog.Close()
                                             End If
                                         End Sub)
    End Sub
    ''' <summary>
    ''' Several close handlers call this after their dialog is gone, so activation returns to the
    ''' main window.
    ''' </summary>
    Private Sub OnBringMainWindowIntoView()
        _dispatcher.CheckBeginInvokeOnUI(Sub() Activate())
    End Sub
#End Region
#Region "CONTROL METHODS"
    ''' <summary>
    ''' Loading the main window
    ''' </summary>
    ''' <param name="sender">The sender</param>
    ''' <param name="e">Arguments</param>
    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Registers this window as the application's main window once it has loaded, then applies
        ' the accent.
        Application.Current.MainWindow = Me
        InitWindowThemeStyle()
    End Sub
    ''' <summary>
    ''' Initializes our metro style theme, this color theme will effect our tool tips and scroll bars.
    ''' </summary>
    Private Sub InitWindowThemeStyle()
        Dim theme As Accent = ThemeManager.GetAccent("Blue")
        ' ResourceDictionary.Add throws when the key already exists, so each key is removed before
        ' it is added.
        theme.Resources.Remove("IdealForegroundColorBrush")
        theme.Resources.Add("IdealForegroundColorBrush", New SolidColorBrush(Colors.Black))

        theme.Resources.Remove("WindowTitleColorBrush")
        ' A new brush is built from the primary colour value. The title brush therefore keeps the
        ' colour as it is at this moment and does not follow later changes to the primary brush.
        Dim customBlueBrush As SolidColorBrush = CType(FindResource("AccuGoldMainPrimary"), SolidColorBrush)
        theme.Resources.Add("WindowTitleColorBrush", New SolidColorBrush(customBlueBrush.Color))

        ' DetectAppStyle().Item1 is the base theme currently in use, so only the accent changes,
        ' and only on this window.
        ThemeManager.ChangeAppStyle(Me, theme, ThemeManager.DetectAppStyle.Item1)
    End Sub
    Private Shared Sub MainWindowSizeChanged(ByVal sender As Object, ByVal e As SizeChangedEventArgs) Handles Me.SizeChanged
        ' Both the new and previous size are passed on, because the rule depends on the direction
        ' of the change.
        ToggleCommentPaneIfNecessary(e.NewSize, e.PreviousSize)
    End Sub
    ''' <summary>
    ''' In the main window, comment pane is hidden if the window width is under a certain width
    ''' </summary>
    ''' <param name="newSize">New size of the window</param>
    ''' <param name="oldSize">Old size of the window</param>
    Private Shared Sub ToggleCommentPaneIfNecessary(ByVal newSize As Size, ByVal oldSize As Size)
        ' Acts only when the width moves in one direction past 950. Shrinking from 1000 to 900
        ' hides the pane and growing from 900 to 1000 shows it. Shrinking from 1200 to 1000 or
        ' growing from 800 to 900 does nothing, and a width of exactly 950 matches neither branch.
        ' A further shrink below 950, such as from 940 to 930, sends the hide message again.
        If newSize.Width < oldSize.Width AndAlso newSize.Width < 950 Then
            Messenger.Default.Send(New HideCommentPaneMessage())
        ElseIf newSize.Width > oldSize.Width AndAlso newSize.Width > 950 Then
            Messenger.Default.Send(New ShowCommentPaneMessage())
        End If
    End Sub
    ''' <summary>
    ''' Switches tabs only in a measuring settings dialog that is already open; with none open, the
    ''' message is ignored.
    ''' </summary>
    Private Sub GoToProfileLibraryTab(ByVal message As GoToMeasuringSettingProfileLibraryTabMessage)
        _dispatcher.CheckBeginInvokeOnUI(
            Sub()
                If _measuringSettingsDialog IsNot Nothing Then
                    _measuringSettingsDialog.ProfileLibraryTab.IsSelected = True
                End If
            End Sub)
    End Sub
    Private Sub WelcomeScreenFlyout_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles WelcomeScreenFlyout.MouseDown
        _dispatcher.CheckBeginInvokeOnUI(Sub()
                                             ' DragMove throws unless the left button is down,
                                             ' hence the check; pressing on either flyout lets the
                                             ' user drag the whole window.
                                             If e.LeftButton = MouseButtonState.Pressed Then
                                                 DragMove()
                                             End If
                                         End Sub)
    End Sub
    Private Sub StartMenuFlyout_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles StartMenuFlyout.MouseDown
        _dispatcher.CheckBeginInvokeOnUI(Sub()
                                             If e.LeftButton = MouseButtonState.Pressed Then
                                                 DragMove()
                                             End If
                                         End Sub)
    End Sub
    Private Sub OnCloseWelcomeScreen(ByVal msg As CloseWelcomeScreenMessage)
        ' Leaving the welcome screen applies the blue light command style before the flyout
        ' closes.
        ChangeWindowCommandsToLightStyle()
        _dispatcher.CheckBeginInvokeOnUI(Sub() WelcomeScreenFlyout.IsOpen = False)
    End Sub

    Private Sub ChangeWindowCommandsToDarkStyle()
        ' Same steps as the light style but with the orange accent; it is applied when companion
        ' mode turns off, and the title brush still takes the primary colour.
        Dim theme As Accent = ThemeManager.GetAccent("Orange")
        theme.Resources.Remove("IdealForegroundColorBrush")
        theme.Resources.Add("IdealForegroundColorBrush", New SolidColorBrush(Colors.Black))

        Dim customBlueBrush As SolidColorBrush = CType(FindResource("AccuGoldMainPrimary"), SolidColorBrush)
        theme.Resources.Remove("WindowTitleColorBrush")
        theme.Resources.Add("WindowTitleColorBrush", New SolidColorBrush(customBlueBrush.Color))

        ThemeManager.ChangeAppStyle(Me, theme, ThemeManager.DetectAppStyle.Item1)
    End Sub

    Private Sub ChangeWindowCommandsToLightStyle()
        ' Repeats the steps of InitWindowThemeStyle; it is used when the welcome screen closes and
        ' when companion mode turns on.
        Dim theme As Accent = ThemeManager.GetAccent("Blue")
        theme.Resources.Remove("IdealForegroundColorBrush")
        theme.Resources.Add("IdealForegroundColorBrush", New SolidColorBrush(Colors.Black))

        Dim customBlueBrush As SolidColorBrush = CType(FindResource("AccuGoldMainPrimary"), SolidColorBrush)
        theme.Resources.Remove("WindowTitleColorBrush")
        theme.Resources.Add("WindowTitleColorBrush", New SolidColorBrush(customBlueBrush.Color))

        ThemeManager.ChangeAppStyle(Me, theme, ThemeManager.DetectAppStyle.Item1)
    End Sub
    Private Sub OnWindowCompanionModeAboutToChange(ByVal msg As WindowCompanionModeAboutToChangeMessage)
        _isCompanionModeTransitionGoingOn = True
        ' Bounds are captured only when companion mode is entered from the normal window state.
        ' When the window is maximized or minimized, or already in companion mode, the earlier
        ' saved bounds stay as they are.
        If Not _isInCompanionMode AndAlso WindowState = WindowState.Normal Then
            _windowPositionBeforeCompanionMode = New Tuple(Of Double, Double, Double, Double)(Top, Left, Width, Height)
        End If
    End Sub
    Private Sub OnWindowCompanionModeChanged(ByVal msg As WindowCompanionModeChangedMessage)
        _isCompanionModeTransitionGoingOn = False
        ' Content is True when companion mode is now on. The light style goes with companion mode
        ' and the dark style with normal mode.
        _isInCompanionMode = msg.Content
        If _isInCompanionMode Then
            ChangeWindowCommandsToLightStyle()
        ElseIf Not _isInCompanionMode Then
            ChangeWindowCommandsToDarkStyle()
        End If
        ' On leaving companion mode the saved bounds are restored, assigning only the properties
        ' that differ. For example, with saved values (100, 200, 1280, 800) and Top already 100,
        ' only Left, Width and Height are set. Because the tuple is never cleared, a later exit
        ' with no new capture restores the same bounds.
        If Not _isInCompanionMode AndAlso _windowPositionBeforeCompanionMode IsNot Nothing Then
            If _windowPositionBeforeCompanionMode.Item1 <> Top Then
                Top = _windowPositionBeforeCompanionMode.Item1
            End If
            If _windowPositionBeforeCompanionMode.Item2 <> Left Then
                Left = _windowPositionBeforeCompanionMode.Item2
            End If
            If _windowPositionBeforeCompanionMode.Item3 <> Width Then
                Width = _windowPositionBeforeCompanionMode.Item3
            End If
            If _windowPositionBeforeCompanionMode.Item4 <> Height Then
                Height = _windowPositionBeforeCompanionMode.Item4
            End If
        End If
    End Sub
    Private Sub MainWindow_StateChanged(sender As Object, e As EventArgs) Handles Me.StateChanged
        ' Maximizing or minimizing while in companion mode first leaves companion mode and
        ' remembers that it did; returning to normal switches it back on. For example, maximize in
        ' companion mode toggles it off and sets the flag, and restoring to normal toggles it on
        ' and clears the flag. State changes during a mode transition are ignored.
        If Not _isCompanionModeTransitionGoingOn Then
            If WindowState = WindowState.Maximized OrElse WindowState = WindowState.Minimized Then
                If _isInCompanionMode Then
                    _wasInCompanionModeBeforeResize = True
                    Messenger.Default.Send(Of ToggleWindowCompanionModeMessage)(New ToggleWindowCompanionModeMessage)
                End If
            ElseIf _wasInCompanionModeBeforeResize AndAlso
                Not _isInCompanionMode Then
                Messenger.Default.Send(Of ToggleWindowCompanionModeMessage)(New ToggleWindowCompanionModeMessage)
                _wasInCompanionModeBeforeResize = False
            End If
        End If
    End Sub
#End Region
#Region "MEASURING SETTINGS DIALOG"
    Private Async Sub OnShowMatrixWindow(ByVal message As ShowMatrixWindowMessage)
        Await _dispatcher.RunAsync(
            Sub()
                ' A closed WPF window cannot be shown again, so a closed or never-created matrix
                ' window is replaced by a new one. A loaded one is reused, shown if hidden and
                ' restored if minimized.
                If _matrixWindow Is Nothing OrElse Not _matrixWindow.IsLoaded Then
                    _matrixWindow = New MatrixWindow
                End If
                If Not _matrixWindow.IsVisible Then
                    _matrixWindow.Show()
                End If
                If _matrixWindow.WindowState = WindowState.Minimized Then
                    _matrixWindow.WindowState = WindowState.Normal
                End If
            End Sub)
    End Sub
    ''' <summary>
    ''' Closes the dashboard and clears its field, then activates the main window once the
    ''' dispatcher call has been awaited.
    ''' </summary>
    Private Async Sub OnCloseDeviceDashboardDialog(ByVal message As CloseDeviceDashboardDialogMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _deviceDashboardDialog IsNot Nothing Then
                    _deviceDashboardDialog.Close()
                End If
                _deviceDashboardDialog = Nothing
            End Sub)
        OnBringMainWindowIntoView()
    End Sub
    Private Async Sub OnShowDeviceDashboardDialog(ByVal message As ShowDeviceDashboardDialogMessage)
        ' The trial status refresh is requested before the dashboard is created.
        Messenger.Default.Send(New RequestTrialStatusRefreshMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _deviceDashboardDialog IsNot Nothing Then
                    _deviceDashboardDialog.Close()
                End If
                _deviceDashboardDialog = Nothing

                If IsMainWindowValid Then
                    _deviceDashboardDialog = New DeviceDashboardDialog With {.Owner = Me}
                    ' ShowDialog returns only after the dialog closes, so this lambda stays on the
                    ' stack for the dialog's whole lifetime. The matching close message closes the
                    ' dialog through the field.
                    _deviceDashboardDialog.ShowDialog()
                End If
            End Sub)
    End Sub
    Private Async Sub OnShowToast(ByVal message As ShowToastMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _toastDialog IsNot Nothing Then
                    _toastDialog.Close()
                End If

                If IsMainWindowValid Then
                    ' The message content becomes the toast's DataContext, and any toast still
                    ' open is closed before the new one is shown.
                    _toastDialog = New ToastDialog With {.Owner = Me, .DataContext = message.Content}
                    _toastDialog.ShowDialog()
                End If
            End Sub)
    End Sub
    ''' <summary>
    ''' Close counterpart of OnShowToast; it clears the field but, unlike the dashboard close, does
    ''' not activate the main window.
    ''' </summary>
    Private Async Sub OnCloseToast(ByVal message As CloseToastMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _toastDialog IsNot Nothing Then
                    _toastDialog.Close()
                End If
                _toastDialog = Nothing
            End Sub)

    End Sub
    ''' <summary>
    ''' Closes the connection dialog and then brings the main window back to the foreground.
    ''' </summary>
    Private Async Sub OnCloseConnectionManagementDialog(ByVal message As CloseConnectionManagementDialogMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _connectionManagementDialog IsNot Nothing Then
                    _connectionManagementDialog.Close()
                End If
                _connectionManagementDialog = Nothing
            End Sub)
        OnBringMainWindowIntoView()
    End Sub
    Private Async Sub OnShowUpdateAvailableDialog(ByVal message As ShowUpdateAvailableMessage)
        Await _dispatcher.RunAsync(
           Sub()
               If _updateAvailableDialog IsNot Nothing Then
                   _updateAvailableDialog.Close()
               End If
               _updateAvailableDialog = Nothing

               If IsMainWindowValid Then
                   ' The whole message is set as the dialog's DataContext, so the dialog binds to
                   ' the message's own properties.
                   _updateAvailableDialog = New AutoUpdateAvailableDialog With {.Owner = Me, .DataContext = message}
                   _updateAvailableDialog.ShowDialog()
               End If
           End Sub)
    End Sub
    Private Async Sub OnShowConnectionManagementDialog(ByVal msg As ShowConnectionManagementMenuMessage)
        Messenger.Default.Send(New RequestTrialStatusRefreshMessage)
        Await _dispatcher.RunAsync(
            Sub()
                ' Same close-then-show pattern as the other dialogs; here the field is cleared
                ' inside the check, which has the same effect.
                If _connectionManagementDialog IsNot Nothing Then
                    _connectionManagementDialog.Close()
                    _connectionManagementDialog = Nothing
                End If
                If IsMainWindowValid Then
                    _connectionManagementDialog = New ConnectionManagementDialog With {.Owner = Me}
                    _connectionManagementDialog.ShowDialog()
                End If
            End Sub)
    End Sub
    ''' <summary>
    ''' The progress dialog is modal and stays up until CloseWaveDownloadProgressMessage closes it
    ''' through the field.
    ''' </summary>
    Private Async Sub OnShowWaveDownloadProgressMessage(ByVal msg As ShowWaveDownloadProgressMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _waveDownloadProgressDialog IsNot Nothing Then
                    _waveDownloadProgressDialog.Close()
                End If
                _waveDownloadProgressDialog = Nothing

                If IsMainWindowValid Then
                    _waveDownloadProgressDialog = New WaveDownloadProgressDialog With {.Owner = Me}
                    _waveDownloadProgressDialog.ShowDialog()
                End If
            End Sub)
    End Sub
    ''' <summary>
    ''' Closes the progress dialog without activating the main window afterwards.
    ''' </summary>
    Private Async Sub OnCloseWaveDownloadProgressMessage(ByVal msg As CloseWaveDownloadProgressMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _waveDownloadProgressDialog IsNot Nothing Then
                    _waveDownloadProgressDialog.Close()
                End If
                _waveDownloadProgressDialog = Nothing
            End Sub)
    End Sub
    ''' <summary>
    ''' Same close-then-show pattern, showing the usage statistics dialog modally over this window.
    ''' </summary>
    Private Async Sub OnShowUsageStatisticsDialog(ByVal msg As ShowUsageStatisticsDialogMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _usageStatisticsDialog IsNot Nothing Then
                    _usageStatisticsDialog.Close()
                End If
                _usageStatisticsDialog = Nothing

                If IsMainWindowValid Then
                    _usageStatisticsDialog = New UsageStatisticsDialog With {.Owner = Me}
                    _usageStatisticsDialog.ShowDialog()
                End If
            End Sub)
    End Sub
    Private Async Sub OnShowActivationWizard(ByVal msg As ShowActivationWizardMessage)
        ' The trial status refresh is requested before the activation wizard is created.
        Messenger.Default.Send(New RequestTrialStatusRefreshMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _activationWizard IsNot Nothing Then
                    _activationWizard.Close()
                End If
                _activationWizard = Nothing

                If IsMainWindowValid Then
                    _activationWizard = New ActivationWizard With {.Owner = Me}
                    _activationWizard.ShowDialog()
                End If
            End Sub)
    End Sub
    ''' <summary>
    ''' Same close-then-show pattern; the field holds the wizard shown for reanalysis.
    ''' </summary>
    Private Async Sub OnShowReanalyzeDialog(obj As ShowReanalyzeDialogMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _reanalyzeDialog IsNot Nothing Then
                    _reanalyzeDialog.Close()
                End If
                _reanalyzeDialog = Nothing

                If IsMainWindowValid Then
                    _reanalyzeDialog = New ReanalyzeWizard With {.Owner = Me}
                    _reanalyzeDialog.ShowDialog()
                End If
            End Sub)
    End Sub
    ''' <summary>
    ''' Same close-then-show pattern for the about dialog.
    ''' </summary>
    Private Async Sub OnShowAboutDialog(msg As ShowAboutDialogMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _aboutDialog IsNot Nothing Then
                    _aboutDialog.Close()
                End If
                _aboutDialog = Nothing

                If IsMainWindowValid Then
                    _aboutDialog = New AboutDialog With {.Owner = Me}
                    _aboutDialog.ShowDialog()
                End If
            End Sub)
    End Sub
    ''' <summary>
    ''' Same close-then-show pattern; the share dialog is closed again by
    ''' CloseShareRawSessionDialogMessage.
    ''' </summary>
    Private Async Sub OnShowShareRawSessionDialog(message As ShowShareRawSessionDialogMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _shareRawSessionDialog IsNot Nothing Then
                    _shareRawSessionDialog.Close()
                End If
                _shareRawSessionDialog = Nothing

                If IsMainWindowValid Then
                    _shareRawSessionDialog = New ShareRawSessionDialog With {.Owner = Me}
                    _shareRawSessionDialog.ShowDialog()
                End If
            End Sub)
    End Sub
    ''' <summary>
    ''' Closes the share dialog and then activates the main window.
    ''' </summary>
    Private Async Sub OnCloseShareRawSessionDialog(message As CloseShareRawSessionDialogMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _shareRawSessionDialog IsNot Nothing Then
                    _shareRawSessionDialog.Close()
                End If
                _shareRawSessionDialog = Nothing
            End Sub)
        OnBringMainWindowIntoView()
    End Sub
    ''' <summary>
    ''' Closes whichever measuring settings dialog is open, whatever tab it was opened on, and then
    ''' activates the main window.
    ''' </summary>
    Private Async Sub OnCloseMeasuringSettingsDialog(message As CloseMeasuringSettingsDialogMessage)
        Await _dispatcher.RunAsync(
             Sub()
                 If _measuringSettingsDialog IsNot Nothing Then
                     _measuringSettingsDialog.Close()
                 End If
                 _measuringSettingsDialog = Nothing
             End Sub)
        OnBringMainWindowIntoView()
    End Sub
    ''' <summary>
    ''' Same close-then-show pattern for the settings dialog.
    ''' </summary>
    Private Async Sub OnShowSettingsDialog(msg As ShowSettingsMenuMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _settingsDialog IsNot Nothing Then
                    _settingsDialog.Close()
                End If
                _settingsDialog = Nothing

                If IsMainWindowValid Then
                    _settingsDialog = New SettingsDialog With {.Owner = Me}
                    _settingsDialog.ShowDialog()
                End If
            End Sub)
    End Sub
#End Region
#Region "MESSAGE BOXES"
    Private Async Sub OnShowMessageBox(ByVal msg As Navigation.ShowMessageBoxMessage)
        ' The window is brought forward first, so the message box appears over an active main
        ' window.
        OnBringMainWindowIntoView()
        Dim result As MessageBoxResult
        Await _dispatcher.RunAsync(
            Sub()
                ' The box is owned by this window. The result is captured from the lambda and read
                ' after the Await, which relies on RunAsync finishing only after the lambda has
                ' run.
                result = MessageBox.Show(Me, msg.Body, msg.Title, msg.Style, msg.Icon)
            End Sub)
        ' Without a callback the answer is discarded. Being an Async Sub, this handler gives the
        ' sender no return value, so the callback is the only way to receive the result.
        If msg.Callback IsNot Nothing Then
            msg.Callback.Invoke(result)
        End If
    End Sub
#End Region
#Region "AUTOUPDATE"
    ''' <summary>
    ''' Modal error dialog; a repeated message closes the open one and shows a new one.
    ''' </summary>
    Private Async Sub ShowInstallationErrorDialog()
        Await _dispatcher.RunAsync(
           Sub()
               If _installationErrorDialog IsNot Nothing Then
                   _installationErrorDialog.Close()
               End If
               _installationErrorDialog = Nothing

               If IsMainWindowValid Then
                   _installationErrorDialog = New InstallationErrorDialog With {.Owner = Me}
                   _installationErrorDialog.ShowDialog()
               End If
           End Sub)
    End Sub
    ''' <summary>
    ''' Three different outdated messages lead here, so they share one dialog. A second message
    ''' while it is open closes it and shows a fresh one.
    ''' </summary>
    Private Async Sub ShowTouchLibraryUpdateDialog()
        Await _dispatcher.RunAsync(
           Sub()
               If _touchLibraryUpdateDialog IsNot Nothing Then
                   _touchLibraryUpdateDialog.Close()
               End If
               _touchLibraryUpdateDialog = Nothing

               If IsMainWindowValid Then
                   _touchLibraryUpdateDialog = New TouchLibraryUpdateDialog With {.Owner = Me}
                   _touchLibraryUpdateDialog.ShowDialog()
               End If
           End Sub)
    End Sub
#End Region
#Region "PROFILE LIBRARY AND FAVORITES TABS"
    Private Async Sub OnShowJournalDialog(ByVal message As ShowJournalDialogMessage)
        ' The trial status refresh is requested before the journal dialog is created.
        Messenger.Default.Send(New RequestTrialStatusRefreshMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _journalDialog IsNot Nothing Then
                    _journalDialog.Close()
                End If
                _journalDialog = Nothing

                If IsMainWindowValid Then
                    _journalDialog = New JournalDialog With {.Owner = Me}
                    _journalDialog.ShowDialog()
                End If
            End Sub)
    End Sub
    ''' <summary>
    ''' Closes the journal dialog, clears its field and then activates the main window.
    ''' </summary>
    Private Async Sub OnCloseJournalDialog(ByVal message As CloseJournalDialogMessage)
        Await _dispatcher.RunAsync(
           Sub()
               If _journalDialog IsNot Nothing Then
                   _journalDialog.Close()
               End If
               _journalDialog = Nothing
           End Sub)
        OnBringMainWindowIntoView()
    End Sub
    ''' <summary>
    ''' The three tab handlers differ only in which tab they select, and any open measuring settings
    ''' dialog is closed first so that only one exists.
    ''' </summary>
    Private Async Sub OnShowProfileLibraryTab(ByVal msg As ShowProfileLibraryMessage)
        Messenger.Default.Send(New RequestTrialStatusRefreshMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _measuringSettingsDialog IsNot Nothing Then
                    _measuringSettingsDialog.Close()
                End If
                _measuringSettingsDialog = Nothing

                If IsMainWindowValid Then
                    _measuringSettingsDialog = New MeasuringSettingsDialog With {.Owner = Me}
                    ' The tab must be chosen before ShowDialog, which does not return until the
                    ' dialog closes.
                    _measuringSettingsDialog.ProfileLibraryTab.IsSelected = True
                    _measuringSettingsDialog.ShowDialog()
                End If
            End Sub)
    End Sub
    ''' <summary>
    ''' Opens the measuring settings dialog on its manual settings tab, following the same steps as
    ''' the profile library variant.
    ''' </summary>
    Private Async Sub OnShowManualSettingsTab(ByVal msg As ShowManualSettingsMessage)
        Messenger.Default.Send(New RequestTrialStatusRefreshMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _measuringSettingsDialog IsNot Nothing Then
                    _measuringSettingsDialog.Close()
                End If
                _measuringSettingsDialog = Nothing

                If IsMainWindowValid Then
                    _measuringSettingsDialog = New MeasuringSettingsDialog With {.Owner = Me}
                    _measuringSettingsDialog.ManualSettingsTab.IsSelected = True
                    _measuringSettingsDialog.ShowDialog()
                End If
            End Sub)
    End Sub
    ''' <summary>
    ''' Opens the measuring settings dialog on its favorites tab, following the same steps as the
    ''' profile library variant.
    ''' </summary>
    Private Async Sub ShowProfileFavoritesTab(message As ShowProfileFavoritesMessage)
        Messenger.Default.Send(New RequestTrialStatusRefreshMessage)
        Await _dispatcher.RunAsync(
            Sub()
                If _measuringSettingsDialog IsNot Nothing Then
                    _measuringSettingsDialog.Close()
                End If
                _measuringSettingsDialog = Nothing

                If IsMainWindowValid Then
                    _measuringSettingsDialog = New MeasuringSettingsDialog With {.Owner = Me}
                    _measuringSettingsDialog.ProfileFavoritesTab.IsSelected = True
                    _measuringSettingsDialog.ShowDialog()
                End If
            End Sub)
    End Sub
#End Region
End Class
