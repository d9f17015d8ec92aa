' Runs an online update check and exposes its progress as bindable text, tooltip and flags, and
' also opens the website and the update or upgrade links. The constructor checks its dependencies,
' attaches handlers to a VersionCheck and asks for the online state. An Online result triggers a
' request for the latest version, which is then compared with the executing assembly's version.
' The update links carry a serial taken first from good licenses and otherwise from the last
' connected sensor or device. Cleanup detaches the handlers, while Dispose disposes the
' VersionCheck itself.
Imports Obdedex.BuildingBlocks.DorbeLio
Imports System.Reflection
Imports Talbelia.Devices
Imports Obdedex.BuildingBlocks.Licensing.Licenses
Imports GalaSoft.MvvmLight


Namespace Dialogs
Public Class UpdateCheck
    Inherits ViewModelBase
    Implements IDisposable

#Region "Constants"

    ''' <summary>
    ''' Passed to VersionCheck as the product identifier used when asking for the latest version.
    ''' </summary>
    Public Const TalbeliaIdForAccuGold As String = "YOUR_UPDATE_PRODUCT_ID"

#End Region


#Region "Fields"

    ''' <summary>
    ''' These starting strings are overwritten by CheckForUpdatesInit inside the constructor before
    ''' any binding can read them.
    ''' </summary>
    Private _updateStateText As String = "Update State Placeholder Text"
    Private _updateStateTooltip As String = "Update State Placeholder Tooltip"
    Private _updateNewerVersionIsAvailable As Boolean
    Private _updateCheckIsRunning As Boolean = True

    Private _updater As Obdedex.BuildingBlocks.DorbeLio.VersionCheck

    Private _isDisposedValue As Boolean

    Private ReadOnly _licenseStore As IStoreLicenses
    Private ReadOnly _processStarter As IStartAProcess
    ''' <summary>
    ''' Supplies the fallback serials used when no license carries a usable sensor serial.
    ''' </summary>
    Private ReadOnly _lastSerials As LastSensorAndDeviceSerial

    ''' <summary>
    ''' Cached result of the background serial lookup, plus a flag that makes the lookup start at
    ''' most once.
    ''' </summary>
    Private _noSerialsForUpdateLinkAvailable As Boolean
    Private _noSerialsCheckedOnce As Boolean

#End Region


#Region "Properties"

    Public Property UpdateStateText() As String
        Get
            Return _updateStateText
        End Get
        Private Set(ByVal value As String)
            _updateStateText = value
            RaisePropertyChanged("UpdateStateText")
        End Set
    End Property

    Public Property UpdateStateTooltip() As String
        Get
            Return _updateStateTooltip
        End Get
        Private Set(ByVal value As String)
            _updateStateTooltip = value
            RaisePropertyChanged("UpdateStateTooltip")
        End Set
    End Property

    Public Property UpdateNewerVersionIsAvailable() As Boolean
        Get
            Return _updateNewerVersionIsAvailable
        End Get
        Private Set(ByVal value As Boolean)
            _updateNewerVersionIsAvailable = value
            RaisePropertyChanged("UpdateNewerVersionIsAvailable")
        End Set
    End Property

    Public Property UpdateCheckIsRunning() As Boolean
        Get
            Return _updateCheckIsRunning
        End Get
        Private Set(ByVal value As Boolean)
            _updateCheckIsRunning = value
            RaisePropertyChanged("UpdateCheckIsRunning")
        End Set
    End Property

    ''' <summary>
    ''' The first read returns the default False and starts the lookup, and the real value arrives
    ''' later through a change notification. The flag is set right after the start, so later reads
    ''' only return the cached value.
    ''' </summary>
    Public ReadOnly Property NoSerialsForUpdateLinkAvailable() As Boolean
        Get
            If Not _noSerialsCheckedOnce Then

                UpdateNoSerialsForUpdateLinkAvailableAsync()
                _noSerialsCheckedOnce = True

            End If

            Return _noSerialsForUpdateLinkAvailable
        End Get
    End Property

    ''' <summary>
    ''' The lookup runs on a thread-pool task, and the change notification is raised from that task
    ''' when it finishes.
    ''' </summary>
    Private Sub UpdateNoSerialsForUpdateLinkAvailableAsync()

        Task.Factory.StartNew(
            Sub()

                Dim updateData = GetUpdateData()
                ' True when neither the licenses nor the last device serials give a non-blank
                ' serial.
                _noSerialsForUpdateLinkAvailable = String.IsNullOrWhiteSpace(updateData.Serial)

                RaisePropertyChanged("NoSerialsForUpdateLinkAvailable")

            End Sub)

    End Sub

#End Region


#Region "Constructor"

    ''' <summary>
    ''' Lets callers inject the process starter, license store and serial source. A null argument is
    ''' rejected before the update check starts.
    ''' </summary>
    Friend Sub New(ByVal processStarter As IStartAProcess, ByVal licenseStore As IStoreLicenses, ByVal lastSerials As LastSensorAndDeviceSerial)

        If processStarter Is Nothing Then Throw New ArgumentNullException("processStarter")
        If licenseStore Is Nothing Then Throw New ArgumentNullException("licenseStore")
        If lastSerials Is Nothing Then Throw New ArgumentNullException("lastSerials")

        _processStarter = processStarter
        _licenseStore = licenseStore
        _lastSerials = lastSerials

        CheckForUpdatesInit()

    End Sub

    ''' <summary>
    ''' Default wiring, taking the license store from ViewModelLocator.
    ''' </summary>
    Public Sub New()
        Me.New(New ProcessStarter(), New LicenseStoreProxy(ViewModelLocator.LicenseStore), LastSensorAndDeviceSerial.Create())
    End Sub

#End Region


#Region "Update Check"

    ''' <summary>
    ''' Fields are set directly because this runs inside the constructor. The handlers are attached
    ''' before GetOnlineStateAsync so its result cannot arrive unobserved.
    ''' </summary>
    Private Sub CheckForUpdatesInit()

        _updater = New Obdedex.BuildingBlocks.DorbeLio.VersionCheck(TalbeliaIdForAccuGold)

        AddHandler _updater.UnhandledAsyncException, AddressOf OnUpdaterUnhandledAsyncException
        AddHandler _updater.OnlineStateResultReceived, AddressOf OnUpdaterOnlineStateResultReceived
        AddHandler _updater.LatestVersionReceived, AddressOf OnUpdaterLatestVersionReceived

        _updateCheckIsRunning = True
        _updateStateText = "Checking for updates."
        _updateStateTooltip = "Checking online state."

        _updater.GetOnlineStateAsync()

    End Sub

    ''' <summary>
    ''' Only detaches the handlers; disposing _updater is left to Dispose.
    ''' </summary>
    Private Sub CheckForUpdatesCleanup()

        RemoveHandler _updater.UnhandledAsyncException, AddressOf OnUpdaterUnhandledAsyncException
        RemoveHandler _updater.OnlineStateResultReceived, AddressOf OnUpdaterOnlineStateResultReceived
        RemoveHandler _updater.LatestVersionReceived, AddressOf OnUpdaterLatestVersionReceived

    End Sub

    Private Sub OnUpdaterUnhandledAsyncException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        UpdateStateText = "Error while checking for updates."
        UpdateStateTooltip = "Exception Message: " & e.ExceptionObject.Message
        UpdateCheckIsRunning = False
    End Sub

    ''' <summary>
    ''' Only Online continues the check, by requesting the latest version, whose result arrives in
    ''' OnUpdaterLatestVersionReceived. Every other state ends the check, and an unlisted state
    ''' shows its enum name in the tooltip.
    ''' </summary>
    Private Sub OnUpdaterOnlineStateResultReceived(ByVal sender As Object, ByVal e As OnlineStateEventArgs)
        If e.OnlineState = OnlineStates.Online Then
            UpdateStateText = "Checking for updates..."
            UpdateStateTooltip = "Fetching latest version."
            UpdateCheckIsRunning = True
            _updater.GetLatestVersionAsync()
        ElseIf e.OnlineState = OnlineStates.NoInternet Then
            UpdateStateText = "Update check failed: No connection to internet."
            UpdateStateTooltip = Nothing
            UpdateCheckIsRunning = False
        ElseIf e.OnlineState = OnlineStates.NoUpdateServer Then
            UpdateStateText = "Update check failed: No connection to update Server."
            UpdateStateTooltip = Nothing
            UpdateCheckIsRunning = False
        Else
            UpdateStateText = "Update check failed."
            UpdateStateTooltip = "Reason: " & e.OnlineState.ToString()
            UpdateCheckIsRunning = False
        End If
    End Sub

    Private Sub OnUpdaterLatestVersionReceived(ByVal sender As Object, ByVal e As VersionInfoEventArgs)

        UpdateCheckIsRunning = False

        ' GetExecutingAssembly is the assembly containing this class, so this is the version that
        ' gets compared.
        Dim executingAssemblyVersion = Assembly.GetExecutingAssembly().GetName.Version

        ' UpdateNewerVersionIsAvailable is only ever set to True here; the else branch does not
        ' clear it.
        If _updater.IsNewerVersionAvailable(executingAssemblyVersion) Then
            UpdateNewerVersionIsAvailable = True
            UpdateStateText = "New version is available: " & e.VersionInfo.Version.ToString()
            UpdateStateTooltip = e.VersionInfo.FileName & ": " & e.VersionInfo.Description
        Else
            UpdateStateText = "Newest version installed."
            UpdateStateTooltip = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Called on ViewModelBase cleanup; runs the base cleanup first, then detaches the updater
    ''' handlers.
    ''' </summary>
    Public Overrides Sub Cleanup()
        MyBase.Cleanup()
        CheckForUpdatesCleanup()
    End Sub

    Friend Sub OnOpenTalbeliaWebsite()

        Dim webLink As String = My.Resources.ViewModelResources.TalbeliaWebsiteUrl
        OpenUrl(webLink)

    End Sub

    Private Sub OpenUrl(ByVal webLink As String)
        _processStarter.Start(webLink)
    End Sub

    ''' <summary>
    ''' The update and upgrade links differ only in the token passed to UrlBuilder; both use the
    ''' same serial data.
    ''' </summary>
    Friend Sub OnOpenSoftwareUpdateLink()
        OpenSoftwareUpdateLink("accugold")
    End Sub

    Friend Sub OnOpenSoftwareUpgradeLink()
        OpenSoftwareUpdateLink("accugoldv2")
    End Sub

    ''' <summary>
    ''' The URL is built even when the serial is blank, for example when no license or device serial
    ''' was found.
    ''' </summary>
    Private Sub OpenSoftwareUpdateLink(ByVal applicationToken As String)

        Dim updateUrlBuilder = New UrlBuilder(applicationToken)
        Dim updateData = GetUpdateData()

        Dim webLink = updateUrlBuilder.BuildUrl(updateData.Serial, updateData.CustomerOrderNumber)

        OpenUrl(webLink.ToString())

    End Sub

#End Region

#Region "UpdateData"

    ''' <summary>
    ''' A license serial wins, and device serials are used only when the license result is blank.
    ''' </summary>
    Private Function GetUpdateData() As UpdateLinkData

        Dim updateData = GetUpdateDataFromLicense()

        If String.IsNullOrWhiteSpace(updateData.Serial) Then
            updateData = GetUpdateDataFromConnectedDevice()
        End If

        Return updateData
    End Function

    Private Function GetUpdateDataFromConnectedDevice() As UpdateLinkData

        ' LastAgmsSerial is preferred; if both serials are blank, the result has a blank serial.
        Dim serial = _lastSerials.LastAgmsSerial

        If String.IsNullOrWhiteSpace(serial) Then
            serial = _lastSerials.LastDeviceSerial
        End If

        Dim updateData = New UpdateLinkData With
        {
            .Serial = serial,
            .CustomerOrderNumber = "99999"
        }

        Return updateData
    End Function

    ''' <summary>
    ''' Takes the first distinct serial. For example, sensor serials "*", "A1", "B2" and "A1" give {
    ''' "A1", "B2" }, so "A1" is used.
    ''' </summary>
    Private Function GetUpdateDataFromLicense() As UpdateLinkData

        Dim serials = GetSerialFromLicenses(_licenseStore.GoodLicenses)

        Dim updateData As UpdateLinkData

        If serials.Count = 0 Then
            updateData = New UpdateLinkData With
                {
                    .Serial = "",
                    .CustomerOrderNumber = "99999"
                }
        Else
            updateData = New UpdateLinkData With
            {
                .Serial = serials.First,
                .CustomerOrderNumber = "99999"
            }
        End If

        Return updateData
    End Function

    Private Shared Function GetSerialFromLicenses(ByVal good As Obdedex.BuildingBlocks.Licensing.ReadOnlyLicenseCollection) As String()

        Dim flattendLicenses = GetLicenses(good)

        Dim serials As New List(Of String)

        For Each flattendLicense In flattendLicenses

            ' Entries whose SensorSerial is "*" are skipped, and Contains keeps the list free of
            ' duplicates while preserving first-seen order.
            If flattendLicense.SensorSerial <> "*" AndAlso Not serials.Contains(flattendLicense.SensorSerial) Then
                serials.Add(flattendLicense.SensorSerial)
            End If

        Next

        Return serials.ToArray()

    End Function

    Private Shared Function GetLicenses(ByVal good As Obdedex.BuildingBlocks.Licensing.ReadOnlyLicenseCollection) As IEnumerable(Of MultiSensorCalibrationHeader)
        ' Only the PayloadLicense entries of the good licenses are converted into calibration
        ' headers.
        Return MultisensorLicenseConverter.Convert(good.OfType(Of PayloadLicense)())
    End Function

#End Region


#Region "IDisposable Implementation"

    ''' <summary>
    ''' _updater is disposed only when Dispose is called explicitly. The flag makes repeated calls
    ''' harmless, and event handlers are removed by Cleanup, not here.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not _isDisposedValue Then
            If disposing Then
                _updater.Dispose()
            End If
        End If
        _isDisposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Call the Dispose(disposing As Boolean) method.
        Dispose(True)
        ' Prevent GC from disposing the Object twice.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Carries the serial and order number that UrlBuilder needs to build a link.
    ''' </summary>
    Private Class UpdateLinkData

        Public Property Serial As String
        Public Property CustomerOrderNumber As String
    End Class

End Class
End Namespace
