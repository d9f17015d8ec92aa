' Wraps a settings store so that reads go straight through and writes are saved and announced.
' Each property setter passes the current value, the new value and a lambda that assigns it to
' CheckAndSave. CheckAndSave skips the write when the two are equal under the default equality
' comparer. Otherwise SetAndSave runs the lambda, calls Save on the store, and then raises
' SettingsWereChanged, in that order. The favorites methods also go through SetAndSave, and the
' constructor runs a one-time upgrade step before the wrapper is used.
Imports System.Collections.ObjectModel
Imports Talbelia.AccuGold.MeasuringSettings

Partial Public Class SettingsWrapper
    ''' <summary>
    ''' The wrapper keeps no values of its own, so every getter reports whatever this store
    ''' currently holds.
    ''' </summary>
    Private ReadOnly _settings As IHoldNativeSettings

    ''' <summary>
    ''' Raised only from SetAndSave, after Save has returned, so an assignment that changes nothing
    ''' never raises it.
    ''' </summary>
    Public Event SettingsWereChanged As EventHandler(Of EventArgs)

    Public Property SelectedDoseUnit As DoseUnit
        Get
            Return _settings.SelectedDoseUnit
        End Get
        Set(value As DoseUnit)
            ' Assigning the dose unit that is already selected makes CheckAndSave return early,
            ' with no Save and no event; a different unit is written, saved and then announced.
            CheckAndSave(_settings.SelectedDoseUnit, value, Sub() _settings.SelectedDoseUnit = value)
        End Set
    End Property

    Public Property SelectedTimeBase As TimeBase
        Get
            Return _settings.SelectedTimeBase
        End Get
        Set(value As TimeBase)
            CheckAndSave(_settings.SelectedTimeBase, value, Sub() _settings.SelectedTimeBase = value)
        End Set
    End Property

    Public Property SelectedScaling As Scaling
        Get
            Return _settings.SelectedScaling
        End Get
        Set(value As Scaling)
            CheckAndSave(_settings.SelectedScaling, value, Sub() _settings.SelectedScaling = value)
        End Set
    End Property

    Public Property SelectedUnitPosition As UnitPosition
        Get
            Return _settings.SelectedUnitPosition
        End Get
        Set(value As UnitPosition)
            CheckAndSave(_settings.SelectedUnitPosition, value, Sub() _settings.SelectedUnitPosition = value)
        End Set
    End Property

    Public Property IsAutoQuickStartEnabled As Boolean
        Get
            Return _settings.IsAutoQuickStartEnabled
        End Get
        Set(value As Boolean)
            CheckAndSave(_settings.IsAutoQuickStartEnabled, value, Sub() _settings.IsAutoQuickStartEnabled = value)
        End Set
    End Property

    Public Property UseDapAsIcForQuickStart As Boolean
        Get
            Return _settings.UseDapAsIcForQuickStart
        End Get
        Set(value As Boolean)
            CheckAndSave(_settings.UseDapAsIcForQuickStart, value, Sub() _settings.UseDapAsIcForQuickStart = value)
        End Set
    End Property

    Public Property UseDlpAsIcForQuickStart As Boolean
        Get
            Return _settings.UseDlpAsIcForQuickStart
        End Get
        Set(value As Boolean)
            CheckAndSave(_settings.UseDlpAsIcForQuickStart, value, Sub() _settings.UseDlpAsIcForQuickStart = value)
        End Set
    End Property

    Public Property IsFirstStartup As Boolean
        Get
            Return _settings.IsFirstStartup
        End Get
        Set(value As Boolean)
            CheckAndSave(_settings.IsFirstStartup, value, Sub() _settings.IsFirstStartup = value)
        End Set
    End Property

    Public Property RegisteredDigitizerSerial As String
        Get
            Return _settings.RegisteredDigitizerSerial
        End Get
        Set(value As String)
            ' Strings are compared by content, so assigning an equal serial does nothing, while
            ' changing Nothing to an empty string counts as a change and is saved.
            CheckAndSave(_settings.RegisteredDigitizerSerial, value, Sub() _settings.RegisteredDigitizerSerial = value)
        End Set
    End Property

    Public Property IsInCompanionMode As Boolean
        Get
            Return _settings.IsInCompanionMode
        End Get
        Set(value As Boolean)
            CheckAndSave(_settings.IsInCompanionMode, value, Sub() _settings.IsInCompanionMode = value)
        End Set
    End Property

    Public Property LastDeviceSerial As String
        Get
            Return _settings.LastDeviceSerial
        End Get
        Set(value As String)
            CheckAndSave(_settings.LastDeviceSerial, value, Sub() _settings.LastDeviceSerial = value)
        End Set
    End Property

    Public Property IsMatrixWindowStayOnTopEnabled As Boolean
        Get
            Return _settings.IsMatrixWindowStayOnTopEnabled
        End Get
        Set(value As Boolean)
            CheckAndSave(_settings.IsMatrixWindowStayOnTopEnabled, value, Sub() _settings.IsMatrixWindowStayOnTopEnabled = value)
        End Set
    End Property

    Public Property PreferredVoltageType As VoltageType
        Get
            Return _settings.PreferredVoltageType
        End Get
        Set(value As VoltageType)
            CheckAndSave(_settings.PreferredVoltageType, value, Sub() _settings.PreferredVoltageType = value)
        End Set
    End Property

    Public Property IsInExtendedTrial As Boolean
        Get
            Return _settings.IsInExtendedTrial
        End Get
        Set(value As Boolean)
            CheckAndSave(_settings.IsInExtendedTrial, value, Sub() _settings.IsInExtendedTrial = value)
        End Set
    End Property

    Public Property IsAutoWaveDownloadEnabled As Boolean
        Get
            Return _settings.IsAutoWaveDownloadEnabled
        End Get
        Set(value As Boolean)
            CheckAndSave(_settings.IsAutoWaveDownloadEnabled, value, Sub() _settings.IsAutoWaveDownloadEnabled = value)
        End Set
    End Property

    Public Property AutoWaveDownloadMode As AutoWaveDownloadMode
        Get
            Return _settings.AutoWaveDownloadMode
        End Get
        Set(value As AutoWaveDownloadMode)
            CheckAndSave(_settings.AutoWaveDownloadMode, value, Sub() _settings.AutoWaveDownloadMode = value)
        End Set
    End Property

    Public Property SelectedLanguageCode As String
        Get
            Return _settings.SelectedLanguageCode
        End Get
        Set(value As String)
            CheckAndSave(_settings.SelectedLanguageCode, value, Sub() _settings.SelectedLanguageCode = value)
        End Set
    End Property

    Public Property SelectedDapAreaUnit As DapAreaUnit
        Get
            Return _settings.SelectedDapAreaUnit
        End Get
        Set(value As DapAreaUnit)
            CheckAndSave(_settings.SelectedDapAreaUnit, value, Sub() _settings.SelectedDapAreaUnit = value)
        End Set
    End Property

    Public Property SelectedDlpLengthUnit As DlpLengthUnit
        Get
            Return _settings.SelectedDlpLengthUnit
        End Get
        Set(value As DlpLengthUnit)
            CheckAndSave(_settings.SelectedDlpLengthUnit, value, Sub() _settings.SelectedDlpLengthUnit = value)
        End Set
    End Property

    Public Property TrialCookieUnhealthy As Boolean
        Get
            Return _settings.TrialCookieUnhealthy
        End Get
        Set(value As Boolean)
            CheckAndSave(_settings.TrialCookieUnhealthy, value, Sub() _settings.TrialCookieUnhealthy = value)
        End Set
    End Property

    Public Property RecentlyUsedSessions As List(Of String)
        Get
            Return _settings.RecentlyUsedSessions
        End Get
        Set(value As List(Of String))
            ' The default comparer for List(Of String) compares references, so assigning the same
            ' list instance after editing it in place counts as unchanged and is not saved, while
            ' a new list with identical contents is saved and announced.
            CheckAndSave(_settings.RecentlyUsedSessions, value, Sub() _settings.RecentlyUsedSessions = value)
        End Set
    End Property

    Public Property RecentlyUsedMeasurementProfiles As List(Of String)
        Get
            Return _settings.RecentlyUsedMeasurementProfiles
        End Get
        Set(value As List(Of String))
            CheckAndSave(_settings.RecentlyUsedMeasurementProfiles, value, Sub() _settings.RecentlyUsedMeasurementProfiles = value)
        End Set
    End Property

    Public ReadOnly Property ProfileFavorites As ReadOnlyCollection(Of String)
        Get
            ' Exposed read-only, so favorites can only be changed through the three methods below,
            ' each of which saves and raises the event.
            Return _settings.ProfileFavorites
        End Get
    End Property

    Public Sub SetProfileFavorites(ByVal favorites As IEnumerable(Of String))
        ' Unlike the property setters, this skips the equality check, so it saves and raises the
        ' event even when the new favorites match the old ones.
        SetAndSave(Sub() _settings.SetProfileFavorites(favorites))
    End Sub

    Public Sub AddFavorite(ByVal profileId As String)
        ' Guards against duplicates: adding an id that is already a favorite returns before
        ' anything is saved or announced.
        If ProfileFavorites.Contains(profileId) Then
            Return
        End If

        SetAndSave(Sub() _settings.AddFavorite(profileId))
    End Sub

    Public Sub RemoveFavorite(ByVal profileId As String)
        ' There is no presence check here, so removing an id that is not a favorite still calls
        ' Save and raises the event.
        SetAndSave(Sub() _settings.RemoveFavorite(profileId))
    End Sub

    Public Sub New(ByVal settings As IHoldNativeSettings)
        _settings = settings
        ' Runs during construction, before any caller can subscribe, and without SetAndSave, so
        ' the upgrade never raises SettingsWereChanged.
        UpgradeSettings()
    End Sub

    Private Sub UpgradeSettings()
        ' The flag is cleared only after Upgrade returns and is then saved, so later constructions
        ' skip the upgrade. If Upgrade throws, the flag stays set and the next construction tries
        ' again.
        If _settings.UpgradeRequired Then
            _settings.Upgrade()
            _settings.UpgradeRequired = False
            _settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' Generic, so each property is compared using the equality rules of its own type rather than
    ''' boxed object equality.
    ''' </summary>
    Private Sub CheckAndSave(Of T)(ByVal oldValue As T, ByVal newValue As T, ByVal setNewValue As Action)
        If ValueIsEqualToOld(Of T)(oldValue, newValue) Then
            Return
        End If

        SetAndSave(setNewValue)
    End Sub

    Private Shared Function ValueIsEqualToOld(Of T)(ByVal oldValue As T, ByVal newValue As T) As Boolean
        ' Enums and Booleans compare by value, strings by content, and List(Of String) by
        ' reference, because List does not override Equals.
        Return EqualityComparer(Of T).Default.Equals(oldValue, newValue)
    End Function

    Private Sub SetAndSave(ByVal setter As Action)
        ' The order matters: the value is assigned first, then persisted, and only then announced,
        ' so handlers that read the wrapper see values that are already saved. If Save throws, the
        ' store keeps the new value, but the event is not raised.
        setter.Invoke()
        _settings.Save()

        RaiseEvent SettingsWereChanged(Me, New EventArgs())
    End Sub
End Class
