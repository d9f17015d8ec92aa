Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.AccuGold.Modals

''' <summary>
''' Every property reads or writes My.Settings directly. Setters change only the in-memory values,
''' and nothing is written to disk until Save is called.
''' </summary>
Public Class NativeSettings
    Implements IHoldNativeSettings

    ''' <summary>
    ''' Reads and writes go to the shared My.Settings object, so every NativeSettings instance sees
    ''' the same values, and a change made through one instance is visible through all others at
    ''' once. A getter returns the saved user value if there is one, otherwise the default from the
    ''' settings definition.
    ''' </summary>
    Public Property SelectedDoseUnit As DoseUnit Implements IHoldNativeSettings.SelectedDoseUnit
        Set(value As DoseUnit)
            My.Settings.SelectedDoseUnit = value
        End Set
        Get
            Return My.Settings.SelectedDoseUnit
        End Get
    End Property

    ''' <summary>
    ''' Like the other enum settings here, the value passes through unchanged, with no check that it
    ''' is a defined member of TimeBase.
    ''' </summary>
    Public Property SelectedTimeBase As TimeBase Implements IHoldNativeSettings.SelectedTimeBase
        Set(value As TimeBase)
            My.Settings.SelectedTimeBase = value
        End Set
        Get
            Return My.Settings.SelectedTimeBase
        End Get
    End Property

    Public Property SelectedScaling As Scaling Implements IHoldNativeSettings.SelectedScaling
        Set(value As Scaling)
            My.Settings.SelectedScaling = value
        End Set
        Get
            Return My.Settings.SelectedScaling
        End Get
    End Property

    Public Property SelectedUnitPosition As UnitPosition Implements IHoldNativeSettings.SelectedUnitPosition
        Set(value As UnitPosition)
            My.Settings.SelectedUnitPosition = value
        End Set
        Get
            Return My.Settings.SelectedUnitPosition
        End Get
    End Property

    ''' <summary>
    ''' The class never changes this flag on its own. It keeps whatever a caller last assigned, and
    ''' the change lasts only if Save follows.
    ''' </summary>
    Public Property IsFirstStartup As Boolean Implements IHoldNativeSettings.IsFirstStartup
        Set(value As Boolean)
            My.Settings.IsFirstStartup = value
        End Set
        Get
            Return My.Settings.IsFirstStartup
        End Get
    End Property

    ''' <summary>
    ''' Stored exactly as given, including Nothing or an empty string. There is no trimming or
    ''' format check, so callers comparing serials must normalise them themselves.
    ''' </summary>
    Public Property RegisteredDigitizerSerial As String Implements IHoldNativeSettings.RegisteredDigitizerSerial
        Set(value As String)
            My.Settings.RegisteredDigitizerSerial = value
        End Set
        Get
            Return My.Settings.RegisteredDigitizerSerial
        End Get
    End Property

    Public Property IsInCompanionMode As Boolean Implements IHoldNativeSettings.IsInCompanionMode
        Set(value As Boolean)
            My.Settings.IsInCompanionMode = value
        End Set
        Get
            Return My.Settings.IsInCompanionMode
        End Get
    End Property

    ''' <summary>
    ''' Only this setter changes the flag. Upgrade below does not clear it, but
    ''' ApplicationSettingsBase.Upgrade copies every value from the earlier version, this one
    ''' included, so after Upgrade it reads whatever that version last saved.
    ''' </summary>
    Public Property UpgradeRequired As Boolean Implements IHoldNativeSettings.UpgradeRequired
        Set(value As Boolean)
            My.Settings.UpgradeRequired = value
        End Set
        Get
            Return My.Settings.UpgradeRequired
        End Get
    End Property

    Public Property ConfigHealthy As Boolean Implements IHoldNativeSettings.ConfigHealthy
        Set(value As Boolean)
            My.Settings.ConfigHealthy = value
        End Set
        Get
            Return My.Settings.ConfigHealthy
        End Get
    End Property

    ''' <summary>
    ''' Kept separate from RegisteredDigitizerSerial. Setting one never changes the other.
    ''' </summary>
    Public Property LastDeviceSerial As String Implements IHoldNativeSettings.LastDeviceSerial
        Set(value As String)
            My.Settings.LastDeviceSerial = value
        End Set
        Get
            Return My.Settings.LastDeviceSerial
        End Get
    End Property

    Public Property IsMatrixWindowStayOnTopEnabled As Boolean Implements IHoldNativeSettings.IsMatrixWindowStayOnTopEnabled
        Set(value As Boolean)
            My.Settings.IsMatrixWindowStayOnTopEnabled = value
        End Set
        Get
            Return My.Settings.IsMatrixWindowStayOnTopEnabled
        End Get
    End Property

    Public Property PreferredVoltageType As VoltageType Implements IHoldNativeSettings.PreferredVoltageType
        Set(value As VoltageType)
            My.Settings.PreferredVoltageType = value
        End Set
        Get
            Return My.Settings.PreferredVoltageType
        End Get
    End Property

    Public Property IsInExtendedTrial As Boolean Implements IHoldNativeSettings.IsInExtendedTrial
        Set(value As Boolean)
            My.Settings.IsInExtendedTrial = value
        End Set
        Get
            Return My.Settings.IsInExtendedTrial
        End Get
    End Property

    Public Property IsAutoWaveDownloadEnabled As Boolean Implements IHoldNativeSettings.IsAutoWaveDownloadEnabled
        Set(value As Boolean)
            My.Settings.IsAutoWaveDownloadEnabled = value
        End Set
        Get
            Return My.Settings.IsAutoWaveDownloadEnabled
        End Get
    End Property

    ''' <summary>
    ''' Stored independently of IsAutoWaveDownloadEnabled. Nothing here stops a mode from being set
    ''' while the feature is disabled.
    ''' </summary>
    Public Property AutoWaveDownloadMode As AutoWaveDownloadMode Implements IHoldNativeSettings.AutoWaveDownloadMode
        Set(value As AutoWaveDownloadMode)
            My.Settings.AutoWaveDownloadMode = value
        End Set
        Get
            Return My.Settings.AutoWaveDownloadMode
        End Get
    End Property

    ''' <summary>
    ''' The string is stored without checking that it names a known culture.
    ''' </summary>
    Public Property SelectedLanguageCode As String Implements IHoldNativeSettings.SelectedLanguageCode
        Set(value As String)
            My.Settings.SelectedLanguageCode = value
        End Set
        Get
            Return My.Settings.SelectedLanguageCode
        End Get
    End Property

    Public Property SelectedDapAreaUnit As DapAreaUnit Implements IHoldNativeSettings.SelectedDapAreaUnit
        Set(value As DapAreaUnit)
            My.Settings.SelectedDapAreaUnit = value
        End Set
        Get
            Return My.Settings.SelectedDapAreaUnit
        End Get
    End Property

    Public Property SelectedDlpLengthUnit As DlpLengthUnit Implements IHoldNativeSettings.SelectedDlpLengthUnit
        Set(value As DlpLengthUnit)
            My.Settings.SelectedDlpLengthUnit = value
        End Set
        Get
            Return My.Settings.SelectedDlpLengthUnit
        End Get
    End Property

    Public Property TrialCookieUnhealthy As Boolean Implements IHoldNativeSettings.TrialCookieUnhealthy
        Set(value As Boolean)
            My.Settings.TrialCookieUnhealthy = value
        End Set
        Get
            Return My.Settings.TrialCookieUnhealthy
        End Get
    End Property

    Public Property RecentlyUsedSessions As List(Of String) Implements IHoldNativeSettings.RecentlyUsedSessions
        Get
            ' The init call must come first. Enumerable.Cast throws ArgumentNullException on a
            ' Nothing source, so reading a never-set collection would fail without it.
            InitRecentlyUsedSessionsIfNothing()
            ' Returns a new list each time, so editing the result does not change the setting.
            ' Assign a list back through the setter to store it.
            Return My.Settings.RecentlyUsedSessions.Cast(Of String).ToList()
        End Get
        Set(value As List(Of String))
            ' Replaces the whole stored collection, keeping the order of value.
            InitRecentlyUsedSessionsIfNothing()
            ' The stored list is cleared before value is read. If value is Nothing,
            ' value.ToArray() then throws after the stored list is already empty, leaving an empty
            ' in-memory setting.
            My.Settings.RecentlyUsedSessions.Clear()
            My.Settings.RecentlyUsedSessions.AddRange(value.ToArray())
        End Set
    End Property

    ''' <summary>
    ''' A StringCollection setting with no default value comes back as Nothing, so it is created
    ''' before first use.
    ''' </summary>
    Private Shared Sub InitRecentlyUsedSessionsIfNothing()
        If My.Settings.RecentlyUsedSessions Is Nothing Then
            My.Settings.RecentlyUsedSessions = New Specialized.StringCollection
        End If
    End Sub

    ''' <summary>
    ''' Same copy-in, copy-out pattern as RecentlyUsedSessions. The getter hands out a new List each
    ''' call, and only the setter changes the stored StringCollection.
    ''' </summary>
    Public Property RecentlyUsedMeasurementProfiles As List(Of String) Implements IHoldNativeSettings.RecentlyUsedMeasurementProfiles
        Get
            InitRecentlyUsedMeasurementProfilesIfNothing()
            ' Cast(Of String) is needed because StringCollection is only non-generic IEnumerable.
            ' ToList then makes the detached copy, so callers can sort or trim it freely.
            Return My.Settings.RecentlyUsedMeasurementProfiles.Cast(Of String).ToList()
        End Get
        Set(value As List(Of String))
            InitRecentlyUsedMeasurementProfilesIfNothing()
            ' Clear then AddRange gives replace semantics. For example, stored {a, b} set to {c}
            ' becomes {c}, not {a, b, c}. Duplicates in value are kept as they are.
            My.Settings.RecentlyUsedMeasurementProfiles.Clear()
            My.Settings.RecentlyUsedMeasurementProfiles.AddRange(value.ToArray())
        End Set
    End Property

    ''' <summary>
    ''' Same Nothing guard as for sessions. The new empty collection exists only in memory until
    ''' Save writes it.
    ''' </summary>
    Private Shared Sub InitRecentlyUsedMeasurementProfilesIfNothing()
        If My.Settings.RecentlyUsedMeasurementProfiles Is Nothing Then
            My.Settings.RecentlyUsedMeasurementProfiles = New Specialized.StringCollection
        End If
    End Sub

    ''' <summary>
    ''' Returns a read-only snapshot. Changes go through SetProfileFavorites, AddFavorite or
    ''' RemoveFavorite.
    ''' </summary>
    Public ReadOnly Property ProfileFavorites As ObjectModel.ReadOnlyCollection(Of String) Implements IHoldNativeSettings.ProfileFavorites
        Get
            InitProfileFavoritesIfNothing()
            ' The ReadOnlyCollection wraps a fresh List, not the setting itself. A snapshot taken
            ' before AddFavorite or RemoveFavorite keeps showing the old contents.
            Return New ObjectModel.ReadOnlyCollection(Of String)(My.Settings.ProfileFavorites.Cast(Of String).ToList())
        End Get
    End Property

    Private Shared Sub InitProfileFavoritesIfNothing()
        If My.Settings.ProfileFavorites Is Nothing Then
            ' Creating the collection here means the favorite methods below never see Nothing.
            My.Settings.ProfileFavorites = New Specialized.StringCollection
        End If
    End Sub

    ''' <summary>
    ''' Replaces all favorites, keeping the enumeration order of favorites.
    ''' </summary>
    Public Sub SetProfileFavorites(favorites As IEnumerable(Of String)) Implements IHoldNativeSettings.SetProfileFavorites
        ' favorites is enumerated once by ToArray, after Clear. Passing Nothing throws
        ' ArgumentNullException with the stored favorites already emptied. Duplicate ids in the
        ' input are stored as duplicates.
        InitProfileFavoritesIfNothing()
        My.Settings.ProfileFavorites.Clear()
        My.Settings.ProfileFavorites.AddRange(favorites.ToArray)
    End Sub

    ''' <summary>
    ''' Worked example: favorites [A, B], then AddFavorite("C"), gives [C, A, B], and the
    ''' ProfileFavorites snapshot lists them in that order.
    ''' </summary>
    Public Sub AddFavorite(profileId As String) Implements IHoldNativeSettings.AddFavorite
        InitProfileFavoritesIfNothing()
        ' The newest favorite goes to index 0. Existing ids are not checked, so adding the same id
        ' twice stores it twice.
        My.Settings.ProfileFavorites.Insert(0, profileId)
    End Sub

    ''' <summary>
    ''' Worked example: favorites [C, A, C], then RemoveFavorite("C"), gives [A, C]. A second call
    ''' is needed to drop the later C. Matching is by string equality, so ids differing only in case
    ''' are treated as different.
    ''' </summary>
    Public Sub RemoveFavorite(profileId As String) Implements IHoldNativeSettings.RemoveFavorite
        InitProfileFavoritesIfNothing()
        ' StringCollection.Remove drops only the first matching entry and does nothing if
        ' profileId is absent.
        My.Settings.ProfileFavorites.Remove(profileId)
    End Sub

    ''' <summary>
    ''' Plain pass-through with the getter written first. It behaves the same as the other Boolean
    ''' settings.
    ''' </summary>
    Public Property IsAutoQuickStartEnabled As Boolean Implements IHoldNativeSettings.IsAutoQuickStartEnabled
        Get
            Return My.Settings.IsAutoQuickStartEnabled
        End Get
        Set(value As Boolean)
            My.Settings.IsAutoQuickStartEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' UseDapAsIcForQuickStart and UseDlpAsIcForQuickStart are stored independently. This class
    ''' lets both be true together, so any choice between them is up to the caller.
    ''' </summary>
    Public Property UseDapAsIcForQuickStart As Boolean Implements IHoldNativeSettings.UseDapAsIcForQuickStart
        Set(value As Boolean)
            My.Settings.UseDapAsIcForQuickStart = value
        End Set
        Get
            Return My.Settings.UseDapAsIcForQuickStart
        End Get
    End Property

    Public Property UseDlpAsIcForQuickStart As Boolean Implements IHoldNativeSettings.UseDlpAsIcForQuickStart
        Set(value As Boolean)
            My.Settings.UseDlpAsIcForQuickStart = value
        End Set
        Get
            Return My.Settings.UseDlpAsIcForQuickStart
        End Get
    End Property

    ''' <summary>
    ''' Persists every value set through this class, not just the one last changed.
    ''' </summary>
    Public Sub Save() Implements IHoldNativeSettings.Save
        ' A single call writes the whole My.Settings state, including collections created by the
        ' Init helpers. Without it, every setter and favorite change here is lost when the process
        ' ends.
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' ApplicationSettingsBase.Upgrade copies values saved by a previous application version into
    ''' the current settings. UpgradeRequired is the flag stored for deciding when to call it.
    ''' </summary>
    Public Sub Upgrade() Implements IHoldNativeSettings.Upgrade
        ' Upgrade changes only the in-memory values. Save must follow for the copied values to be
        ' written for the current version. If no earlier version's settings are found, the current
        ' values stay as they are.
        My.Settings.Upgrade()
    End Sub
End Class
