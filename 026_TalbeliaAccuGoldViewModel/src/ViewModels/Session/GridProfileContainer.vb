' Keeps the column profiles that a measurement list grid can show and tracks which one is
' selected. The constructor builds four presets once: an automatic profile that an adjuster
' reshapes to the sensors of the latest measurements, a user profile loaded from and saved to a
' profile store, a standard profile and a profile of all available columns. Measurements passed to
' AdjustAutoProfile are remembered, so the automatic profile can be rebuilt from them when the
' injector reports changed preferred item types. Column edits from the grid become profile items
' and are stored only while the user preset is selected. Dispose detaches from the injector and
' disposes it.
Imports System.Collections.ObjectModel
Imports GalaSoft.MvvmLight
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.CommonTypes.Profiles

Namespace ViewModels.Session
    Public Class GridProfileContainer
        Inherits ViewModelBase
        Implements IDisposable

        Private Shared ReadOnly Log As Logger = New Logger(GetType(GridProfileContainer).FullName)
        Private ReadOnly _standardColumnsProfile As ViewingProfile
        Private ReadOnly _autoColumnsProfile As ViewingProfile
        Private ReadOnly _autoColumnsProfileAdjuster As AutomaticProfileAdjuster
        Private ReadOnly _availableColumnsProfile As ViewingProfile
        ''' <summary>
        ''' Raises PreferredItemTypesChanged, which this container listens to from construction
        ''' until Dispose.
        ''' </summary>
        Private ReadOnly _preferredItemTypesInjector As PreferredItemTypesInjector
        Private ReadOnly _profileStore As IStoreProfiles
        Private _customColumnsProfile As CustomProfile
        Private _columnPresets As ObservableCollection(Of ViewingProfile)
        Private _selectedColumnPreset As ViewingProfile
        ''' <summary>
        ''' Holds the last sequence passed to AdjustAutoProfile, so a change of preferred item types
        ''' can reapply the same measurements; it is Nothing until the first call.
        ''' </summary>
        Private _lastMeasurements As IEnumerable(Of SingleMeasurement)
        Public ReadOnly Property AutoColumnsProfile As ViewingProfile
            Get
                Return _autoColumnsProfile
            End Get
        End Property

        Protected ReadOnly Property AutoColumnsProfileAdjuster As AutomaticProfileAdjuster
            Get
                Return _autoColumnsProfileAdjuster
            End Get
        End Property

        Public ReadOnly Property StandardColumnsProfile As ViewingProfile
            Get
                Return _standardColumnsProfile
            End Get
        End Property
        Public ReadOnly Property CustomColumnsProfile As ViewingProfile
            Get
                Return _customColumnsProfile
            End Get
        End Property

        Public Property SelectedColumnPreset As ViewingProfile
            Get
                Return _selectedColumnPreset
            End Get
            Set(value As ViewingProfile)
                ' Nothing is ignored, so after construction the selection is never Nothing and the
                ' two Is...Selected properties can read its Id without a null check.
                If value Is Nothing Then
                    Return
                End If

                _selectedColumnPreset = value
                RaisePropertyChanged(NameOf(SelectedColumnPreset))
                ' The custom- and auto-selected flags derive from the selection, so they are raised
                ' together with it.
                RaisePropertyChanged(NameOf(IsCustomColumnsPresetSelected))
                RaisePropertyChanged(NameOf(IsAutoColumnsPresetSelected))
            End Set
        End Property

        Public ReadOnly Property ColumnPresets As ObservableCollection(Of ViewingProfile)
            Get
                Return _columnPresets
            End Get
        End Property

        Public ReadOnly Property IsCustomColumnsPresetSelected As Boolean
            Get
                ' The comparison uses Id, not reference; PersistChangesToCustomProfile keeps the
                ' custom Id, so this stays true after an edit is saved.
                Return _selectedColumnPreset.Id.Equals(_customColumnsProfile.Id)
            End Get
        End Property

        Public ReadOnly Property IsAutoColumnsPresetSelected As Boolean
            Get
                Return _selectedColumnPreset.Id.Equals(_autoColumnsProfile.Id)
            End Get
        End Property

        Public ReadOnly Property AllAvailableColumnsTriples As IEnumerable(Of MeasurementItemIdentifierTriple)
            Get
                Return _availableColumnsProfile.Items
            End Get
        End Property

        Public ReadOnly Property StandardColumnsTriples As IEnumerable(Of MeasurementItemIdentifierTriple)
            Get
                Return _standardColumnsProfile.Items
            End Get
        End Property

        Public Sub New(settingsWrapper As SettingsWrapper)
            ' Each constructor ends in the last overload; the public ones supply the list auto
            ' profile and, where no store is passed, a new ListProfileStore.
            Me.New(ProfileDefinitionGenerator.CreateListAutoProfile(), settingsWrapper)
        End Sub

        Protected Sub New(autoColumnsProfile As ViewingProfile, settingsWrapper As SettingsWrapper)
            Me.New(autoColumnsProfile, settingsWrapper, New ListProfileStore())
        End Sub

        Public Sub New(settingsWrapper As SettingsWrapper, profileStore As IStoreProfiles)
            Me.New(ProfileDefinitionGenerator.CreateListAutoProfile(), settingsWrapper, profileStore)
        End Sub

        Protected Sub New(autoColumnsProfile As ViewingProfile, settingsWrapper As SettingsWrapper, profileStore As IStoreProfiles)
            _profileStore = profileStore
            _standardColumnsProfile = ProfileDefinitionGenerator.CreateListStandardProfile()
            _autoColumnsProfile = autoColumnsProfile
            ' The adjuster works on this same auto profile instance, so its later adjustments
            ' change the object held in ColumnPresets.
            _autoColumnsProfileAdjuster = AutomaticProfileAdjusterFactory.Create(Of ListViewProfileMapper)(_autoColumnsProfile)
            _preferredItemTypesInjector = New PreferredItemTypesInjector(_autoColumnsProfileAdjuster, settingsWrapper)
            _availableColumnsProfile = ProfileDefinitionGenerator.CreateListAvailableColumnsProfile()
            _customColumnsProfile = LoadOrCreateCustomProfile()
            ' Presets are offered in this order: auto, user, standard, all available.
            _columnPresets = New ObservableCollection(Of ViewingProfile) From {_autoColumnsProfile, _customColumnsProfile, _standardColumnsProfile, _availableColumnsProfile}
            _selectedColumnPreset = _autoColumnsProfile
            ' This runs before the handler is attached and gives the auto profile the multi-sensor
            ' layout until real measurements arrive.
            AdjustProfileIfMeasurementIsNothing()
            AddHandler _preferredItemTypesInjector.PreferredItemTypesChanged, AddressOf OnPreferredAutoProfileItemTypeChanged
        End Sub

        Private Function LoadOrCreateCustomProfile() As CustomProfile
            ' Only the first stored profile is used and any further ones are ignored; a loaded
            ' profile gets the fixed display name, while its Id and items stay as stored.
            Dim profile As ViewingProfile = _profileStore.LoadProfiles().FirstOrDefault()
            If profile Is Nothing Then
                profile = ProfileDefinitionGenerator.CreateListCustomProfile()
            Else
                profile.Name = "User Columns"
            End If

            ' Whatever the store or the generator returns must be a CustomProfile, or DirectCast
            ' throws InvalidCastException.
            Return DirectCast(profile, CustomProfile)
        End Function

        Public Sub PersistChangesToCustomProfile(columnHeaders As IEnumerable(Of ListViewColumnHeader))

            ' Column edits made while another preset is showing are not stored.
            If Not Me.IsCustomColumnsPresetSelected Then
                Return
            End If

            Log.Log(LogLevel.Notice, "Column Edit recognized")

            Dim profile = BuildProfileFromCurrentColumnSetup(columnHeaders)
            Dim customProfile = ConvertToCustomProfile(profile)
            SaveCustomProfile(customProfile)
            ' Items are reset on the existing instance instead of replacing the field, so the
            ' object already in ColumnPresets and in the selection shows the edit.
            _customColumnsProfile.ResetItems(customProfile.Items)
        End Sub

        Private Sub AdjustProfileIfMeasurementIsNothing()
            ' This is the fallback when there are no measurements: columns for the Multi sensor
            ' with no measurement characteristic.
            _autoColumnsProfileAdjuster.AdjustProfileToSensors(New SensorType() {Sensors.Multi}, MeasurementCharacteristic.None)
        End Sub

        Private Function ConvertToCustomProfile(profile As ViewingProfile) As CustomProfile
            ' Keeping the current name and Id lets the saved profile come back as the user profile
            ' on the next load and still match IsCustomColumnsPresetSelected.
            Dim data As New ViewingProfileData(_customColumnsProfile.Name, _customColumnsProfile.Id)
            data.Items.AddOrSetRange(profile.Items)
            Return New CustomProfile(data)
        End Function

        Private Sub SaveCustomProfile(profile As ViewingProfile)
            ' The store gets a collection holding only this profile, which
            ' LoadOrCreateCustomProfile later reads back as the first profile.
            _profileStore.SaveProfiles(New ViewingProfileCollection From {profile})
        End Sub

        Public Shared Function BuildProfileFromCurrentColumnSetup(columnHeaders As IEnumerable(Of ListViewColumnHeader)) As ViewingProfile

            ' Hidden columns are dropped and the rest keep their on-screen order; for example, A
            ' active at index 2, B inactive at 0 and C active at 0 give the items C, A.
            Dim items = From column In columnHeaders
                          Where column.IsActive
                          Order By column.DisplayIndex
                          Select column.Triple
            Dim data As New ViewingProfileData()
            data.[Items].AddOrSetRange(items)
            Return New ViewingProfile(data)
        End Function


        Public Sub AdjustAutoProfile(measurements As IEnumerable(Of SingleMeasurement))
            _lastMeasurements = measurements
            Me.AdjustAutoProfileToLastMeasurements()
        End Sub

        Private Sub AdjustAutoProfileToLastMeasurements()
            ' Nothing and an empty sequence both fall back to the multi-sensor layout; Count()
            ' enumerates the sequence, and the sensor evaluation and the adjuster enumerate it
            ' again.
            If _lastMeasurements IsNot Nothing AndAlso _lastMeasurements.Count() > 0 Then
                Dim sensors = MeasurementCharacteristicEvaluator.GetSensors(_lastMeasurements)
                _autoColumnsProfileAdjuster.AdjustProfileToSensors(sensors, _lastMeasurements)
            Else
                AdjustProfileIfMeasurementIsNothing()
            End If
        End Sub

        Private Sub OnPreferredAutoProfileItemTypeChanged(sender As Object, e As EventArgs)
            AdjustAutoProfileToLastMeasurements()
        End Sub

        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Later calls return here, so the handler is removed and the injector disposed at most
            ' once.
            If _isDisposedValue Then
                Return
            End If

            If disposing Then
                RemoveHandler _preferredItemTypesInjector.PreferredItemTypesChanged, AddressOf OnPreferredAutoProfileItemTypeChanged
                _preferredItemTypesInjector.Dispose()
            End If

            _isDisposedValue = True
        End Sub

        Private _isDisposedValue As Boolean

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class
End Namespace
