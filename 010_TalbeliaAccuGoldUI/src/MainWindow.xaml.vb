' Hosts the application's main window and turns messages from the view models into window actions:
' flyouts, modal dialogs, message boxes, the busy overlay, the matrix window and title-bar
' colours. The constructor registers every handler on the default messenger, with this window as
' the recipient, before the locator and theme are set up, so view models can reach the window from
' then on. Companion mode runs through two messages: the about-to-change message saves the window
' bounds and marks a transition in progress, and the changed message clears that mark and restores
' the bounds. StateChanged reads the shared flags to leave companion mode on maximize or minimize
' and to re-enter it on restore.
Imports System.Windows.Controls.Primitives
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.UI.Controls
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels
Imports System.Windows.Media
Imports MahApps.Metro
Imports Obdedex.LogWrapper
Imports System.Windows.Threading

<System.CLSCompliant(False)>
Partial Public Class MainWindow
    Inherits TrackingMetroWindow

#Region "Fields"

    ''' <summary>
    ''' Single matrix window instance, reused across show requests and recreated once it is no
    ''' longer loaded.
    ''' </summary>
    Private _matrixWindow As MatrixWindow

    ''' <summary>
    ''' Indicates whether the window is in companion mode.
    ''' </summary>
    Private _isInCompanionMode As Boolean

    ''' <summary>
    ''' Indicates whether the window was in companion mode when it was last resized to maximized or minimized.
    ''' </summary>
    Private _wasInCompanionModeBeforeResize As Boolean

    ' Remember window position before entering into companion mode, so we can restore the position upon leaving companion mode
    ' Top, Left, Width, Height
    Private _windowPositionBeforeCompanionMode As Tuple(Of Double, Double, Double, Double)

    ''' <summary>
    ''' True between the about-to-change and changed companion messages, so that state changes
    ''' caused by the transition itself are not treated as user maximize or minimize actions.
    ''' </summary>
    Private _isCompanionModeTransitionGoingOn As Boolean

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Messaging is registered before the locator lookup, so handlers exist even when the locator
    ''' resource is missing. In that case companion mode is never initialized and the theme brushes
    ''' stay as they are.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        '' -- Initialize the global messaging.
        InitMessaging()

        ' TryFindResource returns Nothing instead of throwing when the key is absent, and TryCast
        ' also gives Nothing for a resource of another type.
        Dim locator = TryCast(TryFindResource("ViewModelLocator"), ViewModelLocator)

        If locator IsNot Nothing Then
            locator.WindowCompanionManager.Initialize(Me)

            If locator.Features.IsBlueThemeFeatureEnabled Then
                '' -- Set brushes color to blue theme ones
                CType(Application.Current.Resources("AccuGoldMainPrimary"), SolidColorBrush).Color = CType(Application.Current.Resources("BluePrimary"), Color)
                ' These lines change the Color of the application-wide brush objects in place
                ' rather than replacing them, so every element already using these brushes picks
                ' up the blue values. InitWindowThemeStyle later reads AccuGoldMainPrimary after
                ' this change.
                CType(Application.Current.Resources("AccuGoldMainSecondary"), SolidColorBrush).Color = CType(Application.Current.Resources("BlueSecondary"), Color)
                CType(Application.Current.Resources("AccuGoldMainSecondaryOverlay"), SolidColorBrush).Color = CType(Application.Current.Resources("BlueSecondaryOverlay"), Color)
                CType(Application.Current.Resources("AccuGoldMainAccent1"), SolidColorBrush).Color = CType(Application.Current.Resources("BlueAccent1"), Color)
            End If
        End If
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Each registration uses this window as the recipient token, so the handlers are tied to this
    ''' instance.
    ''' </summary>
    Private Sub InitMessaging()
        '---------------------------------------------------------------------------------------------------------------
        ' Navigation messages
        '---------------------------------------------------------------------------------------------------------------
        Messenger.Default.Register(Of ShowMatrixWindowMessage)(Me, AddressOf OnShowMatrixWindow)
        ' The close-menu and bring-into-view messages carry nothing the handlers need, so lambdas
        ' drop the message argument.
        Messenger.Default.Register(Of CloseMenuMessage)(Me, Sub() OnCloseMenu())
        Messenger.Default.Register(Of ShowMessageBoxMessage)(Me, AddressOf OnShowMessageBox)

        '---------------------------------------------------------------------------------------------------------------
        ' Profile messages
        '---------------------------------------------------------------------------------------------------------------
        Messenger.Default.Register(Of ShowProfileMenuMessage)(Me, AddressOf ToggleProfileMenu)
        Messenger.Default.Register(Of ShowListProfileMenuMessage)(Me, AddressOf ToggleListProfileMenu)
        Messenger.Default.Register(Of ShowListUnitSettingsMenuMessage)(Me, AddressOf ToggleUnitSettingsMenu)
        ' Both unit-settings message types go to one handler declared for
        ' ShowUnitSettingsMenuMessage, so either message toggles the same flyout.
        Messenger.Default.Register(Of ShowMainUnitSettingsMenuMessage)(Me, AddressOf ToggleUnitSettingsMenu)

        '---------------------------------------------------------------------------------------------------------------
        ' Dialogs messages
        '---------------------------------------------------------------------------------------------------------------
        Messenger.Default.Register(Of ShowApplicationInfoDialogMessage)(Me, AddressOf OnShowApplicationInfoDialog)

        Messenger.Default.Register(Of ShowWaitCursorMessage)(Me, AddressOf OnShowWaitCursor)
        Messenger.Default.Register(Of HideWaitCursorMessage)(Me, AddressOf OnHideWaitCursor)
        Messenger.Default.Register(Of BringMainWindowIntoViewMessage)(Me, Sub() OnBringMainWindowIntoView())

        '---------------------------------------------------------------------------------------------------------------
        ' Start- / Welcome Screen messages
        '---------------------------------------------------------------------------------------------------------------
        Messenger.Default.Register(Of ShowStartScreenMessage)(Me, AddressOf OnShowStartScreen)
        Messenger.Default.Register(Of CloseStartScreenMessage)(Me, AddressOf OnCloseStartScreen)
        Messenger.Default.Register(Of ShowWelcomeScreenMessage)(Me, AddressOf OnShowWelcomeScreen)
        Messenger.Default.Register(Of CloseWelcomeScreenMessage)(Me, AddressOf OnCloseWelcomeScreen)

        Messenger.Default.Register(Of ShowWaveDownloadProgressDialogMessage)(Me, AddressOf OnShowWaveDownloadProgressDialogMessage)
        Messenger.Default.Register(Of ShowUsageStatisticsDialogMessage)(Me, AddressOf OnShowUsageStatisticsDialog)
        Messenger.Default.Register(Of ShowActivationWizardMessage)(Me, AddressOf OnShowActivationWizard)

        '---------------------------------------------------------------------------------------------------------------
        ' Window companion mode messages
        '---------------------------------------------------------------------------------------------------------------
        Messenger.Default.Register(Of WindowCompanionModeChangedMessage)(Me, AddressOf OnWindowCompanionModeChanged)
        Messenger.Default.Register(Of WindowCompanionModeAboutToChangeMessage)(Me, AddressOf OnWindowCompanionModeAboutToChange)

        ' Column editor messages
        Messenger.Default.Register(Of ShowColumnEditorMessage)(Me, AddressOf OnShowColumnEditorDialog)
    End Sub

    '---------------------------------------------------------------------------------------------------------------
    ' Matrix window
    '---------------------------------------------------------------------------------------------------------------
    Private Sub OnShowMatrixWindow(message As ShowMatrixWindowMessage)
        ' IsLoaded is false once a shown window has been closed, so a closed matrix window is
        ' replaced with a fresh instance instead of being shown again.
        If _matrixWindow Is Nothing OrElse Not _matrixWindow.IsLoaded Then
            _matrixWindow = New MatrixWindow()
        End If

        If Not _matrixWindow.IsVisible Then
            _matrixWindow.Show()
        End If

        ' Restores a minimized matrix window so a repeated request always brings it back to normal
        ' size.
        If _matrixWindow.WindowState = WindowState.Minimized Then
            _matrixWindow.WindowState = WindowState.Normal
        End If
    End Sub

#Region "Flyouts"

    '---------------------------------------------------------------------------------------------------------------
    ' Profile menu
    '---------------------------------------------------------------------------------------------------------------
    Private Sub ToggleProfileMenu(msg As ShowProfileMenuMessage)
        ' A ProfileMenuViewModel is built only the first time. Later messages leave the existing
        ' view model in place, so their ProfileCollection and SelectedPair are not applied.
        If ProfileMenuFlyout.DataContext Is Nothing OrElse Not (TypeOf ProfileMenuFlyout.DataContext Is ProfileMenuViewModel) Then
            ProfileMenuFlyout.DataContext = New ProfileMenuViewModel(msg.ProfileCollection, msg.SelectedPair)
        End If

        ' The ClosingFinished handler is attached when this toggle opens the flyout and detached
        ' when this toggle closes it.
        ProfileMenuFlyout.IsOpen = Not ProfileMenuFlyout.IsOpen
        If ProfileMenuFlyout.IsOpen Then
            AddHandler ProfileMenuFlyout.ClosingFinished, AddressOf OnProfileMenuFlyoutClosing
        Else
            RemoveHandler ProfileMenuFlyout.ClosingFinished, AddressOf OnProfileMenuFlyoutClosing
        End If
    End Sub

    '---------------------------------------------------------------------------------------------------------------
    ' List profile menu
    '---------------------------------------------------------------------------------------------------------------
    Private Sub ToggleListProfileMenu(msg As ShowListProfileMenuMessage)
        ' The container from the message is assigned only while the DataContext is not already a
        ' GridProfileContainer. After that, later containers are ignored.
        If ListProfileMenuFlyout.DataContext Is Nothing OrElse Not (TypeOf ListProfileMenuFlyout.DataContext Is ViewModels.Session.GridProfileContainer) Then
            ListProfileMenuFlyout.DataContext = msg.ProfileContainer
        End If

        ListProfileMenuFlyout.IsOpen = Not ListProfileMenuFlyout.IsOpen
        If ListProfileMenuFlyout.IsOpen Then
            AddHandler ListProfileMenuFlyout.ClosingFinished, AddressOf OnProfileMenuFlyoutClosing
        Else
            RemoveHandler ListProfileMenuFlyout.ClosingFinished, AddressOf OnProfileMenuFlyoutClosing
        End If
    End Sub

    ''' <summary>
    ''' Runs when either profile flyout finishes closing, and tells listeners to leave profile edit
    ''' mode.
    ''' </summary>
    Private Sub OnProfileMenuFlyoutClosing(sender As Object, e As RoutedEventArgs)
        Messenger.Default.Send(New DisableProfileEditMessage())
    End Sub

    '---------------------------------------------------------------------------------------------------------------
    ' Unit settings menu
    '---------------------------------------------------------------------------------------------------------------
    Private Sub ToggleUnitSettingsMenu(msg As ShowUnitSettingsMenuMessage)
        ' The message content is not used. Each message of either unit-settings type flips the
        ' flyout's open state.
        SettingsMenuFlyout.IsOpen = Not SettingsMenuFlyout.IsOpen
    End Sub

    '---------------------------------------------------------------------------------------------------------------
    ' Flyout menu messages
    '---------------------------------------------------------------------------------------------------------------
    Private Sub OnCloseMenu()
        MainMenuFlyout.IsOpen = False
    End Sub

#End Region

#Region "MessageBox"

    '---------------------------------------------------------------------------------------------------------------
    ' Message box
    '---------------------------------------------------------------------------------------------------------------
    Private Sub OnShowMessageBox(msg As ShowMessageBoxMessage)
        ' Activation is queued with BeginInvoke, and the modal MessageBox keeps the dispatcher
        ' running, so the window is raised while the box is shown.
        OnBringMainWindowIntoView()

        Dim result = MessageBox.Show(Me, msg.Body, msg.Title, msg.Style, msg.Icon)
        If Not msg.Callback Is Nothing Then
            ' The callback is optional and receives the button the user chose.
            msg.Callback.Invoke(result)
        End If
    End Sub

#End Region

#Region "Window Event Handler"

    ''' <summary>
    ''' Profiles are saved before the close check, so they are saved even when a listener then
    ''' cancels closing.
    ''' </summary>
    Private Shared Sub MainWindowClosing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Messenger.Default.Send(New SaveProfilesMessage())
        Messenger.Default.Send(New ApplicationIsAboutToCloseMessage(
                               Sub(cannotClose As Boolean)
                                   If cannotClose Then
                                       ' Messenger delivery is synchronous, so the close is
                                       ' cancelled only when a listener calls this callback before
                                       ' Send returns. WPF reads e.Cancel after this handler
                                       ' exits.
                                       e.Cancel = True
                                   End If
                               End Sub))
    End Sub

#End Region

#Region "MainMenu"

    ''' <summary>
    ''' The title-bar menu button comes from the window template, so it can only be wired once the
    ''' template is applied. If the part is missing or is not a Button, the main menu simply cannot
    ''' be opened from the title bar.
    ''' </summary>
    Public Overrides Sub OnApplyTemplate()
        Dim lMainMenuButton = GetTemplateChild("PART_TitleBarAppMenuButton")
        If lMainMenuButton IsNot Nothing Then
            Dim mainMenuButton = TryCast(lMainMenuButton, Button)
            If mainMenuButton IsNot Nothing Then
                AddHandler mainMenuButton.Click, AddressOf ToggleMainMenu
            End If
        End If

        MyBase.OnApplyTemplate()
    End Sub

    '---------------------------------------------------------------------------------------------------------------
    ' Main Menu / Hamburger Menu
    '---------------------------------------------------------------------------------------------------------------
    Private Sub ToggleMainMenu(sender As Object, e As EventArgs)
        MainMenuFlyout.IsOpen = Not MainMenuFlyout.IsOpen
    End Sub

    ''' <summary>
    ''' Shown modally with this window as owner, so the call blocks until the dialog closes.
    ''' </summary>
    Private Sub OnShowApplicationInfoDialog(message As ShowApplicationInfoDialogMessage)
        Dim appInfoDialog As Window = New ApplicationInfoDialog
        appInfoDialog.Owner = Me
        appInfoDialog.ShowDialog()
    End Sub

    Private Sub OnShowWaitCursor(message As ShowWaitCursorMessage)
        ' OverrideCursor applies to the whole application, not only to this window.
        Mouse.OverrideCursor = Cursors.Wait

        ' Disabling the window blocks user input while the busy overlay is shown.
        IsEnabled = False

        BusyMessage.Visibility = Visibility.Visible
        BusyIndicator.Visibility = Visibility.Visible

        BusyIndicator.IsIndeterminate = True

        ' Invoking an empty action at Background priority blocks until the dispatcher has handled
        ' higher-priority work such as layout and render. This way the overlay is drawn before the
        ' caller continues with long synchronous work.
        Me.Dispatcher.Invoke(New Action(Sub()
                                        End Sub), DispatcherPriority.Background)
    End Sub

    Private Sub OnHideWaitCursor(message As HideWaitCursorMessage)
        Mouse.OverrideCursor = Nothing

        IsEnabled = True

        ' Hidden keeps the elements' layout space, so the window does not re-layout when the
        ' overlay toggles.
        BusyMessage.Visibility = Visibility.Hidden
        BusyIndicator.IsIndeterminate = False
        BusyIndicator.Visibility = Visibility.Hidden

        ' This empty Invoke uses the default Send priority and so runs at once, without first
        ' waiting for pending render work.
        Me.Dispatcher.Invoke(Sub()
                             End Sub)
    End Sub

    ''' <summary>
    ''' Activate is queued rather than called directly, so a handler that sends this message returns
    ''' before the window is brought forward.
    ''' </summary>
    Private Sub OnBringMainWindowIntoView()
        Me.Dispatcher.BeginInvoke(New Action(Sub()
                                                 Activate()
                                             End Sub))
    End Sub

    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Registers this window as the application's main window once it is loaded.
        Application.Current.MainWindow = Me

        InitWindowThemeStyle()
    End Sub

    ''' <summary>
    ''' Starts from MahApps' Blue accent and overrides its foreground with white and its title
    ''' colour with the current primary brush colour. DetectAppStyle().Item1 keeps the current base
    ''' theme, so only the accent changes. Each key is removed first so Add does not meet an
    ''' existing key.
    ''' </summary>
    Private Sub InitWindowThemeStyle()
        Dim colorBrush As SolidColorBrush = CType(FindResource("AccuGoldMainPrimary"), SolidColorBrush)

        Dim windowAccent As Accent = ThemeManager.GetAccent("Blue")
        windowAccent.Resources.Remove("IdealForegroundColorBrush")
        windowAccent.Resources.Add("IdealForegroundColorBrush", New SolidColorBrush(Colors.White))
        windowAccent.Resources.Remove("WindowTitleColorBrush")
        windowAccent.Resources.Add("WindowTitleColorBrush", New SolidColorBrush(colorBrush.Color))

        'change the app style
        ThemeManager.ChangeAppStyle(Me, windowAccent, ThemeManager.DetectAppStyle().Item1)
    End Sub

    ''' <summary>
    ''' Shared handler: it only forwards the sizes and uses no instance state.
    ''' </summary>
    Private Shared Sub MainWindowSizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        ToggleCommentPaneIfNecessary(e.NewSize, e.PreviousSize)
    End Sub

    ''' <summary>
    ''' The comment pane is hidden only when the window narrows below 950. Shrinking from 1000 to
    ''' 940 hides it. Growing from 900 to 940 does not, nor does shrinking from 1200 to 1000.
    ''' </summary>
    Private Shared Sub ToggleCommentPaneIfNecessary(newSize As Size, oldSize As Size)
        If oldSize.Width > newSize.Width AndAlso newSize.Width < 950 Then
            Messenger.Default.Send(New HideCommentPaneMessage())
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Lets the user drag the window by the start screen flyout. DragMove needs the left button
    ''' held, hence the check.
    ''' </summary>
    Private Sub StartScreenFlyout_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles StartScreenFlyout.MouseDown
        If e.LeftButton = MouseButtonState.Pressed Then
            DragMove()
        End If
    End Sub

    ''' <summary>
    ''' In companion mode the title-bar commands keep the light style while the start screen is
    ''' open.
    ''' </summary>
    Private Sub OnShowStartScreen(msg As ShowStartScreenMessage)
        If Not _isInCompanionMode Then
            ChangeWindowCommandsToDarkStyle()
        End If

        StartScreenFlyout.IsOpen = True
    End Sub

    ''' <summary>
    ''' The light style is restored unconditionally, even if the welcome screen is still open.
    ''' </summary>
    Private Sub OnCloseStartScreen(msg As CloseStartScreenMessage)
        ChangeWindowCommandsToLightStyle()

        StartScreenFlyout.IsOpen = False
    End Sub

    Private Sub WelcomeScreenFlyout_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles WelcomeScreenFlyout.MouseDown
        If e.LeftButton = MouseButtonState.Pressed Then
            DragMove()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the start screen, the welcome screen switches to the dark style regardless of
    ''' companion mode.
    ''' </summary>
    Private Sub OnShowWelcomeScreen(msg As ShowWelcomeScreenMessage)
        ChangeWindowCommandsToDarkStyle()
        WelcomeScreenFlyout.IsOpen = True
    End Sub

    Private Sub OnCloseWelcomeScreen(msg As CloseWelcomeScreenMessage)
        ' While the start screen is still open its title-bar style is kept, so closing the welcome
        ' screen does not undo it.
        If Not StartScreenFlyout.IsOpen Then
            ChangeWindowCommandsToLightStyle()
        End If
        WelcomeScreenFlyout.IsOpen = False
    End Sub

    ''' <summary>
    ''' Switches to the Orange accent with a black foreground. WindowTitleColorBrush is not
    ''' overridden here, so the title colour comes from the Orange accent.
    ''' </summary>
    Private Sub ChangeWindowCommandsToDarkStyle()
        Dim windowAccent As Accent = ThemeManager.GetAccent("Orange")
        windowAccent.Resources.Remove("IdealForegroundColorBrush")
        windowAccent.Resources.Add("IdealForegroundColorBrush", New SolidColorBrush(Colors.Black))
        ThemeManager.ChangeAppStyle(Me, windowAccent, ThemeManager.DetectAppStyle().Item1)
    End Sub

    ''' <summary>
    ''' Builds the same accent as InitWindowThemeStyle, with a white foreground and the current
    ''' primary colour as the title colour.
    ''' </summary>
    Private Sub ChangeWindowCommandsToLightStyle()
        Dim colorBrush As SolidColorBrush = CType(FindResource("AccuGoldMainPrimary"), SolidColorBrush)

        Dim windowAccent As Accent = ThemeManager.GetAccent("Blue")
        windowAccent.Resources.Remove("IdealForegroundColorBrush")
        windowAccent.Resources.Add("IdealForegroundColorBrush", New SolidColorBrush(Colors.White))
        windowAccent.Resources.Remove("WindowTitleColorBrush")
        windowAccent.Resources.Add("WindowTitleColorBrush", New SolidColorBrush(colorBrush.Color))
        ThemeManager.ChangeAppStyle(Me, windowAccent, ThemeManager.DetectAppStyle().Item1)
    End Sub

    ''' <summary>
    ''' The download progress dialog is modal and blocks this handler until it closes. The usage
    ''' statistics and activation wizard handlers below follow the same pattern.
    ''' </summary>
    Private Sub OnShowWaveDownloadProgressDialogMessage(msg As ShowWaveDownloadProgressDialogMessage)
        Dim mwdDialog As Window = New WaveDownloadProgressDialog
        mwdDialog.Owner = Me
        mwdDialog.ShowDialog()
    End Sub

    Private Sub OnShowUsageStatisticsDialog(msg As ShowUsageStatisticsDialogMessage)
        Dim dialog As Window = New UsageStatisticsDialog
        dialog.Owner = Me
        dialog.ShowDialog()
    End Sub

    Private Sub OnShowActivationWizard(msg As ShowActivationWizardMessage)
        Dim dialog As Window = New ActivationWizard
        dialog.Owner = Me
        dialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Raising the transition flag here stops StateChanged from reacting to state changes made
    ''' while the mode switches.
    ''' </summary>
    Private Sub OnWindowCompanionModeAboutToChange(msg As WindowCompanionModeAboutToChangeMessage)
        _isCompanionModeTransitionGoingOn = True

        ' Bounds are captured only when entering companion mode from the Normal state. Maximized
        ' or minimized bounds are never stored, and an older snapshot is kept.
        If Not _isInCompanionMode AndAlso WindowState = WindowState.Normal Then
            ' Remember window position before entering into companion mode, so we can restore the position upon leaving companion mode
            _windowPositionBeforeCompanionMode = New Tuple(Of Double, Double, Double, Double)(Top, Left, Width, Height)
        End If
    End Sub

    ''' <summary>
    ''' Clears the transition flag and stores the new mode taken from the message content.
    ''' </summary>
    Private Sub OnWindowCompanionModeChanged(msg As WindowCompanionModeChangedMessage)
        _isCompanionModeTransitionGoingOn = False
        _isInCompanionMode = msg.Content

        ' While the start screen is open, its title-bar style is switched to match the new mode,
        ' mirroring the rule in OnShowStartScreen.
        If _isInCompanionMode AndAlso StartScreenFlyout.IsOpen Then
            ChangeWindowCommandsToLightStyle()
        ElseIf Not _isInCompanionMode AndAlso StartScreenFlyout.IsOpen Then
            ChangeWindowCommandsToDarkStyle()
        End If

        ' When leaving companion mode, the saved bounds are restored. Each property is set only if
        ' it differs, so unchanged values trigger no property change. The snapshot is not cleared,
        ' and only the next qualifying entry overwrites it.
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

    ''' <summary>
    ''' Maximizing or minimizing while in companion mode leaves that mode and records the fact. For
    ''' example, a companion window is minimized, companion mode is toggled off, and then the window
    ''' is restored to Normal. In that case companion mode is toggled back on and the record is
    ''' cleared. Changes during a transition are ignored.
    ''' </summary>
    Private Sub MainWindow_StateChanged(sender As Object, e As EventArgs) Handles Me.StateChanged
        If Not _isCompanionModeTransitionGoingOn Then
            If WindowState = WindowState.Maximized OrElse WindowState = WindowState.Minimized Then
                If _isInCompanionMode Then
                    _wasInCompanionModeBeforeResize = True
                    Messenger.Default.Send(New ToggleWindowCompanionModeMessage())
                End If
            ElseIf _wasInCompanionModeBeforeResize AndAlso Not _isInCompanionMode Then
                Messenger.Default.Send(New ToggleWindowCompanionModeMessage())
                _wasInCompanionModeBeforeResize = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The column editor opens modally, owned by this window, and this handler returns only after
    ''' it closes.
    ''' </summary>
    Private Sub OnShowColumnEditorDialog(msg As ShowColumnEditorMessage)
        Dim columnEditorDialog As Window = New ColumnEditorDialog()
        columnEditorDialog.Owner = Me
        columnEditorDialog.ShowDialog()
    End Sub

#End Region

End Class
