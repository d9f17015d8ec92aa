Imports System.ComponentModel
Imports GalaSoft.MvvmLight
Imports Obdedex.BuildingBlocks.DorbeLio

Namespace Helpers.Update
Public Class UpdateChecker
    Inherits ViewModelBase
    Implements IDisposable

    ''' <summary>
    ''' Identifier handed to VersionCheck in CheckForUpdatesInit.
    ''' </summary>
    Public Const TalbeliaIdForAccuGold As String = "4094475"

    ''' <summary>
    ''' Replaced by the checking text in the constructor before the view can read it.
    ''' </summary>
    Private _updateStateText As String = "Update State Placeholder Text"

    Private _updateStateTooltip As String = "Update State Placeholder Tooltip"

    Private _updateNewerVersionIsAvailable As Boolean

    Private _updateFailed As Boolean = False

    ''' <summary>
    ''' Starts true so the view shows a running check from construction on. Only the event handlers
    ''' set it to false.
    ''' </summary>
    Private _updateCheckIsRunning As Boolean = True
    Private _applicationIsUptoDate As Boolean = False

    Private _updater As VersionCheck

#Region " Properties "

    ''' <summary>
    ''' Update State Text (Multi-Language)
    ''' </summary>
    Public Property UpdateStateText As String
        Get
            Return Me._updateStateText
        End Get
        Private Set(value As String)
            Me._updateStateText = value
            RaisePropertyChanged("UpdateStateText")
        End Set
    End Property

    ''' <summary>
    ''' Update State Tooltip (Multi-Language)
    ''' </summary>
    Public Property UpdateStateTooltip As String
        Get
            Return Me._updateStateTooltip
        End Get
        Private Set(value As String)
            Me._updateStateTooltip = value
            RaisePropertyChanged("UpdateStateTooltip")
        End Set
    End Property

    ''' <summary>
    ''' Update Available or newer version given (yes/no?)
    ''' </summary>
    Public Property UpdateNewerVersionIsAvailable As Boolean
        Get
            Return Me._updateNewerVersionIsAvailable
        End Get
        Private Set(value As Boolean)
            Me._updateNewerVersionIsAvailable = value
            RaisePropertyChanged("UpdateNewerVersionIsAvailable")
        End Set
    End Property

    ''' <summary>
    ''' Application is up to date (yes/no?)
    ''' </summary>
    Public Property ApplicationIsUpToDate As Boolean
        Get
            Return Me._applicationIsUptoDate
        End Get
        Set(value As Boolean)
            Me._applicationIsUptoDate = value
            RaisePropertyChanged("ApplicationIsUpToDate")
        End Set
    End Property
    ''' <summary>
    ''' Update check failed (yes/no?)
    ''' </summary>
    Public Property UpdateFailed As Boolean
        Get
            Return Me._updateFailed
        End Get
        Set(value As Boolean)
            Me._updateFailed = value
            RaisePropertyChanged("UpdateFailed")
        End Set
    End Property

    ''' <summary>
    ''' Status box going to be shown? (yes/no?)
    ''' </summary>
    Public Property UpdateCheckIsRunning As Boolean
        Get
            Return Me._updateCheckIsRunning
        End Get
        Private Set(value As Boolean)
            Me._updateCheckIsRunning = value
            RaisePropertyChanged("UpdateCheckIsRunning")
        End Set
    End Property

#End Region

    Public Sub New()
        ' check for updates
        CheckForUpdatesInit()
    End Sub

#Region " Update Checks "

    ''' <summary>
    ''' Handlers are attached before GetOnlineStateAsync so that no early result event is missed.
    ''' The check runs in two steps: first the online state, then, only when online, the latest
    ''' version.
    ''' </summary>
    Private Sub CheckForUpdatesInit()
        ' get updater object
        _updater = New VersionCheck(TalbeliaIdForAccuGold)
        ' register assembly exception event listener
        AddHandler _updater.UnhandledAsyncException, AddressOf OnUpdaterUnhandledAsyncException
        ' register assembly status changed event listener
        AddHandler _updater.OnlineStateResultReceived, AddressOf OnUpdaterOnlineStateResultReceived
        ' register assembly result changed event listener
        AddHandler _updater.LatestVersionReceived, AddressOf OnUpdaterLatestVersionReceived
        ' checker is running
        _updateCheckIsRunning = True
        ' These fields are written without change notification. The constructor can do this
        ' because no view is bound to this instance yet.
        _updateStateText = My.Resources.ViewModelResources.AboutWindow_UpdateCheck_State_Checking
        _updateStateTooltip = My.Resources.ViewModelResources.AboutWindow_UpdateCheck_State_Checking_Tooltip
        ' do we have connection yet?
        _updater.GetOnlineStateAsync()
    End Sub

    Private Sub CheckForUpdatesCleanup()
        ' unregister assembly exception event listener
        RemoveHandler _updater.UnhandledAsyncException, AddressOf OnUpdaterUnhandledAsyncException
        ' unregister assembly status changed event listener
        RemoveHandler _updater.OnlineStateResultReceived, AddressOf OnUpdaterOnlineStateResultReceived
        ' unregister assembly result changed event listener
        RemoveHandler _updater.LatestVersionReceived, AddressOf OnUpdaterLatestVersionReceived
    End Sub

    Private Sub OnUpdaterUnhandledAsyncException(sender As Object, e As UnhandledExceptionEventArgs)
        UpdateStateText = My.Resources.ViewModelResources.AboutWindow_UpdateCheck_State_ErrorUnknown
        ' ExceptionObject is typed Object, so Message is resolved late-bound at run time.
        UpdateStateTooltip = String.Format(My.Resources.ViewModelResources.AboutWindow_UpdateCheck_State_ErrorUnknown_Tooltip, e.ExceptionObject.Message)
        UpdateFailed = True
        UpdateCheckIsRunning = False
    End Sub

    Private Sub OnUpdaterOnlineStateResultReceived(sender As Object, e As OnlineStateEventArgs)
        ' Only Online continues to the version query and keeps the check running. Every other
        ' state ends the check with UpdateFailed set.
        If e.OnlineState = OnlineStates.Online Then
            ' update state text
            UpdateStateText = My.Resources.ViewModelResources.AboutWindow_UpdateCheck_State_Checking
            UpdateStateTooltip = My.Resources.ViewModelResources.AboutWindow_UpdateCheck_State_Checking_Tooltip
            ' update check is running
            UpdateCheckIsRunning = True
            ' check for updates with prior set feed type
            _updater.GetLatestVersionAsync()
        ElseIf e.OnlineState = OnlineStates.Offline Then
            ' update state text
            UpdateStateText = My.Resources.ViewModelResources.AboutWindow_UpdateCheck_State_ErrorOffline
            UpdateStateTooltip = Nothing
            ' update check is running
            UpdateCheckIsRunning = False
            ' update check failed
            UpdateFailed = True
        ElseIf e.OnlineState = OnlineStates.ServerError Then
            ' update state text
            UpdateStateText = My.Resources.ViewModelResources.AboutWindow_UpdateCheck_State_ErrorServer
            UpdateStateTooltip = Nothing
            ' update check is running
            UpdateCheckIsRunning = False
            ' update check failed
            UpdateFailed = True
        Else
            ' update state text
            UpdateStateText = My.Resources.ViewModelResources.AboutWindow_UpdateCheck_State_ErrorUnknown
            ' For an unlisted state, its enum name is shown in the tooltip.
            UpdateStateTooltip = String.Format(My.Resources.ViewModelResources.AboutWindow_UpdateCheck_State_ErrorUnknown_Tooltip, e.OnlineState.ToString())
            ' update check failed
            UpdateFailed = True
            ' update check is running
            UpdateCheckIsRunning = False
        End If
    End Sub

    Private Sub OnUpdaterLatestVersionReceived(sender As Object, e As VersionInfoEventArgs)
        ' update check is not running anymore
        UpdateCheckIsRunning = False
        ' check version
        Dim runningVersion As Version = Reflection.Assembly.GetExecutingAssembly().GetName().Version
        If _updater.IsNewerVersionAvailable(runningVersion) Then
            ' ApplicationIsUpToDate stays false on this path. This class sets both flags only to
            ' true, never back to false.
            UpdateNewerVersionIsAvailable = True
            ' material for update available message
            UpdateStateText = String.Format(My.Resources.ViewModelResources.AboutWindow_UpdateCheck_State_NewVersionAvailable, e.VersionInfo.Version.ToString())
            UpdateStateTooltip = e.VersionInfo.FileName & ": " & e.VersionInfo.Description
        Else
            UpdateStateText = My.Resources.ViewModelResources.AboutWindow_UpdateCheck_State_UpToDate
            ApplicationIsUpToDate = True
            UpdateStateTooltip = Nothing
        End If
    End Sub

#End Region

#Region "IDisposable Support"

    Private _isDisposed As Boolean

    ''' <summary>
    ''' Handlers are detached before the updater is disposed, so a result still arriving afterwards
    ''' no longer changes these properties. Cleanup itself has no guard; only Dispose checks
    ''' _isDisposed.
    ''' </summary>
    Public Overrides Sub Cleanup()
        MyBase.Cleanup()

        CheckForUpdatesCleanup()
        _updater.Dispose()
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _isDisposed Then
            If disposing Then
                ' CleanUp is the Cleanup override above, since Visual Basic names are
                ' case-insensitive. It runs only when disposing is true; with no finalizer
                ' declared, the false path does nothing.
                CleanUp()
            End If
        End If
        ' Set on every call, so a second Dispose skips the cleanup.
        _isDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
