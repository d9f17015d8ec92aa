' User settings covering units and display choices, quick-start options, trial and activation
' flags, device serials, language, automatic wave download, window behaviour, and recently used
' sessions and profiles. Save and Upgrade act on the settings as a whole rather than on one
' property.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel

Public Interface IHoldNativeSettings
    Property SelectedDoseUnit As DoseUnit
    Property SelectedTimeBase As TimeBase
    Property SelectedScaling As Scaling
    Property SelectedUnitPosition As UnitPosition
    Property IsAutoQuickStartEnabled As Boolean
    Property UseDapAsIcForQuickStart As Boolean
    Property UseDlpAsIcForQuickStart As Boolean
    Property IsFirstStartup As Boolean
    Property RegisteredDigitizerSerial As String
    Property IsInCompanionMode As Boolean
    Property UpgradeRequired As Boolean
    Property ConfigHealthy As Boolean
    Property LastDeviceSerial As String
    Property IsMatrixWindowStayOnTopEnabled As Boolean
    Property PreferredVoltageType As VoltageType
    Property IsInExtendedTrial As Boolean
    Property IsAutoWaveDownloadEnabled As Boolean
    Property AutoWaveDownloadMode As AutoWaveDownloadMode
    Property SelectedLanguageCode As String
    Property SelectedDapAreaUnit As DapAreaUnit
    Property SelectedDlpLengthUnit As DlpLengthUnit
    Property TrialCookieUnhealthy As Boolean
    ''' <summary>
    ''' Unlike ProfileFavorites, the recently used lists are settable and are exposed as mutable
    ''' List instances.
    ''' </summary>
    Property RecentlyUsedSessions As List(Of String)
    Property RecentlyUsedMeasurementProfiles As List(Of String)
    ''' <summary>
    ''' ProfileFavorites is exposed as a ReadOnlyCollection, so callers change favorites only
    ''' through AddFavorite, RemoveFavorite or SetProfileFavorites.
    ''' </summary>
    ReadOnly Property ProfileFavorites As ReadOnlyCollection(Of String)
    Sub AddFavorite(ByVal profileId As String)
    Sub RemoveFavorite(ByVal profileId As String)
    Sub Save()
    Sub Upgrade()
    Sub SetProfileFavorites(ByVal favorites As IEnumerable(Of String))
End Interface
