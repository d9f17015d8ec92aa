' Backs the reanalyze wizard's settings step. Here the user either picks a stored library profile
' or edits trigger, calibration and per-sensor settings seeded from the original measurement. The
' standard Yukon settings are overlaid with the values recorded in that measurement, turned into
' combo-box and switch entries, and grouped into collections the view binds to. Construction and
' each IsSelected call regenerate all of this, so edits do not survive re-entering the step. On
' Next, the chosen profile or manual values become item/value pairs, the raw replay file name is
' added, and the pairs go out as a reanalysis request through the messenger.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Settings
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Wizard
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Settings
Imports Talbelia.AccuGold.ViewModel.ViewModels.Helpers
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ViewModels.ReanalyzeWizard
Public Class ReanalyzeWizardChangeSettingsStep
    Inherits WizardStepViewModelBase

    Private Shared ReadOnly Log As New Logger

    ''' <summary>
    ''' Owning wizard; its OriginalMeasurement is read both when seeding the settings and when
    ''' building the final request.
    ''' </summary>
    Private ReadOnly _reanalyzeWizard As ReanalyzeWizardViewModel

    Private _profileTreeViewModel As ProfileTreeViewModel
    Private _triggerSettings As ReadOnlySettingsCollection
    Private _agmsSensorSettings As ReadOnlySettingsCollectionWithGroupLabel
    Private _icSensorSettings As ReadOnlySettingsCollectionWithGroupLabel
    Private _ddSensorSettings As ReadOnlySettingsCollectionWithGroupLabel
    Private _maSensorSettings As ReadOnlySettingsCollectionWithGroupLabel
    Private _combinedSensorsSettings As ReadOnlySettingsCollection

    ''' <summary>
    ''' Never reassigned in this class, so the editability of every case comes from the default UI
    ''' state map's entry for NotInitialized.
    ''' </summary>
    Private _lastState As YukonState = YukonState.NotInitialized
    ''' <summary>
    ''' Standard settings overlaid with the original measurement's results; the source for the
    ''' trigger entries and the IC, DD and mA sensor entries.
    ''' </summary>
    Private _lastUpdatedSettings As List(Of YukonSetting)
    Private _lastUpdatedCalibrations As List(Of YukonCalibration)
    ''' <summary>
    ''' Never assigned in this class; the calibration conversion tolerates Nothing through its
    ''' null-conditional Id access.
    ''' </summary>
    Private _lastUpdatedSelectedCalibration As YukonCalibration

    ''' <summary>
    ''' Item/value pairs carried by the reanalysis request; reset to empty on construction and
    ''' whenever the step is selected, and refilled in OnNavigateToNextStep.
    ''' </summary>
    Private _settings As List(Of (ItemType, ValueBase))

    ''' <summary>
    ''' Bound to the presets tab. Together with IsManualTabSelected it decides whether Next is
    ''' enabled and which settings list OnNavigateToNextStep builds.
    ''' </summary>
    Public Property IsPresetsTabSelected As Boolean
        Get
            Return Me._isPresetsTabSelected
        End Get
        Set
            Me.Set(Of Boolean)("IsPresetsTabSelected", Me._isPresetsTabSelected, value)
        End Set
    End Property

    Public Property IsManualTabSelected As Boolean
        Get
            Return Me._isManualTabSelected
        End Get
        Set
            Me.Set(Of Boolean)("IsManualTabSelected", Me._isManualTabSelected, value)
        End Set
    End Property

    Public Overrides ReadOnly Property StepTitle As String
        Get
            Return My.Resources.ViewModelResources.ReanalyzeWizardDialog_SelectSettingsStep_Title
        End Get
    End Property

    Public Overrides ReadOnly Property IsCancellable As Boolean
        Get
            Return True
        End Get
    End Property

    Public Property ProfileTreeViewModel As ProfileTreeViewModel
        Get
            Return Me._profileTreeViewModel
        End Get
        Set(ByVal value As ProfileTreeViewModel)
            Me._profileTreeViewModel = value
            Me.RaisePropertyChanged("ProfileTreeViewModel")
        End Set
    End Property

    Public Property TriggerSettings As ReadOnlySettingsCollection
        Get
            Return Me._triggerSettings
        End Get
        Private Set(ByVal value As ReadOnlySettingsCollection)
            Me._triggerSettings = value
            Me.RaisePropertyChanged("TriggerSettings")
        End Set
    End Property

    Public Property AgmsSensorSettings As ReadOnlySettingsCollectionWithGroupLabel
        Get
            Return Me._agmsSensorSettings
        End Get
        Set(ByVal value As ReadOnlySettingsCollectionWithGroupLabel)
            Me._agmsSensorSettings = value
            Me.RaisePropertyChanged("AgmsSensorSettings")
        End Set
    End Property

    Public Property IcSensorSettings As ReadOnlySettingsCollectionWithGroupLabel
        Get
            Return Me._icSensorSettings
        End Get
        Set(ByVal value As ReadOnlySettingsCollectionWithGroupLabel)
            Me._icSensorSettings = value
            Me.RaisePropertyChanged("IcSensorSettings")
        End Set
    End Property

    Public Property DdSensorSettings As ReadOnlySettingsCollectionWithGroupLabel
        Get
            Return Me._ddSensorSettings
        End Get
        Set(ByVal value As ReadOnlySettingsCollectionWithGroupLabel)
            Me._ddSensorSettings = value
            Me.RaisePropertyChanged("DdSensorSettings")
        End Set
    End Property

    Public Property MaSensorSettings As ReadOnlySettingsCollectionWithGroupLabel
        Get
            Return Me._maSensorSettings
        End Get
        Set(ByVal value As ReadOnlySettingsCollectionWithGroupLabel)
            Me._maSensorSettings = value
            Me.RaisePropertyChanged("MaSensorSettings")
        End Set
    End Property

    ''' <summary>
    ''' Concatenation of the IC, DD and mA entries as one list for the view. OnNavigateToNextStep
    ''' reads the three separate collections instead, so each sensor switch is sent once.
    ''' </summary>
    Public Property CombinedSensorSettings As ReadOnlySettingsCollection
        Get
            Return Me._combinedSensorsSettings
        End Get
        Set(ByVal value As ReadOnlySettingsCollection)
            Me._combinedSensorsSettings = value
            Me.RaisePropertyChanged("CombinedSensorSettings")
        End Set
    End Property

    Private _isPresetsTabSelected As Boolean
    Private _isManualTabSelected As Boolean

    Public Sub New(ByVal container As INavigateAWizard, ByVal reanalyzeWizard As ReanalyzeWizardViewModel,
                   ByVal messenger As IMessenger)
        MyBase.New(container, messenger)
        Me._reanalyzeWizard = reanalyzeWizard

        ' Must run before RebuildAll, which reads _lastUpdatedSettings and
        ' _lastUpdatedCalibrations.
        Me._lastUpdatedSettings = Me.GenerateYukonSettingsFromOriginalMeasurement()
        ' Copied into a fresh list, so the list object held here is not the one the factory
        ' returned.
        Me._lastUpdatedCalibrations = New List(Of YukonCalibration)(YukonSettingsFactory.StandardCalibrationsMenuEntries)
        Me._settings = New List(Of (ItemType, ValueBase))

        ' Builds the view collections before the profile tree exists; none of the Build methods
        ' touch the tree.
        Me.RebuildAll()

        Me._profileTreeViewModel = New ProfileTreeViewModel(New ViewModels.Helpers.ProfileTreeProvider,
                                                            New System.IO.Abstractions.FileSystem,
                                                            New DispatcherHelper,
                                                            New ProfileFavoritesAdapter(New SettingsWrapper(New NativeSettings)), messenger)
        ' Loads the tree in the background, so it can still be empty when the view first appears.
        Me.UpdateProfileTree()

        ' Written to the field directly, so no change notification is raised. Manual starts as the
        ' default tab, which makes Next available at once.
        _isManualTabSelected = True
    End Sub

    ''' <summary>
    ''' Walks the standard settings in order and looks up the first item recorded under the same
    ''' identifier in the original measurement. A match yields a new setting with the same
    ''' identifier and cases and the recorded result as its third argument. No match keeps the
    ''' standard entry unchanged. The result has the same count and order as the standard list.
    ''' </summary>
    Private Function GenerateYukonSettingsFromOriginalMeasurement() As List(Of YukonSetting)
        Dim originalMeasurement As SingleMeasurement = Me._reanalyzeWizard.OriginalMeasurement
        Dim standardSettings As List(Of YukonSetting) = YukonSettingsFactory.StandardSettingsMenuEntries
        Dim resultSettings As List(Of YukonSetting) = New List(Of YukonSetting)

        For Each yukonSetting As YukonSetting In standardSettings
            Dim item As MeasurementItem = originalMeasurement.MeasurementItemCollection.Items(yukonSetting.Identifier).FirstOrDefault()

            If item Is Nothing Then
                resultSettings.Add(yukonSetting)
            Else
                resultSettings.Add(New YukonSetting(yukonSetting.Identifier, yukonSetting.Cases, item.Result))
            End If
        Next

        Return resultSettings
    End Function

    ''' <summary>
    ''' Presets need a chosen profile, while the manual tab alone is enough; with neither tab
    ''' selected, Next stays disabled.
    ''' </summary>
    Protected Overrides Function CanNavigateToNextStep() As Boolean
        If Me.IsPresetsTabSelected AndAlso Me._profileTreeViewModel.SelectedProfile IsNot Nothing Then
            Return True
        ElseIf Me.IsManualTabSelected Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Re-seeds from the original measurement on every visit, discarding edits from an earlier
    ''' visit, and clears the profile tree's selection state through Reset.
    ''' </summary>
    Public Overrides Sub IsSelected()
        MyBase.IsSelected()

        Me._lastUpdatedSettings = Me.GenerateYukonSettingsFromOriginalMeasurement()
        Me._lastUpdatedCalibrations = New List(Of YukonCalibration)(YukonSettingsFactory.StandardCalibrationsMenuEntries)
        Me._settings = New List(Of (ItemType, ValueBase))
        Me.RebuildAll()

        Me._profileTreeViewModel.Reset()
    End Sub

    ''' <summary>
    ''' Init runs on a thread-pool thread and its task is not awaited. Exceptions thrown inside Init
    ''' are logged within that task, so the outer Catch sees only failures to start it.
    ''' </summary>
    Private Sub UpdateProfileTree()
        Try
            Task.Run(Sub()
                         Try
                             Me._profileTreeViewModel.Init()
                         Catch initEx As Exception
                             Log.Error("Error while loading profile tree", initEx)
                         End Try
                     End Sub)
        Catch ex As Exception
            Log.Error("Error while loading profile tree", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Order matters. Trigger entries must exist before the IC, DD and mA builders look up the
    ''' trigger sensor entry in _triggerSettings. The combined list must come last because it reads
    ''' the three sensor collections.
    ''' </summary>
    Private Sub RebuildAll()
        Me.BuildTriggerSettingsEntries()
        Me.BuildAgmsSettingsEntries()
        Me.BuildIcSettingsEntries()
        Me.BuildDdSettingsEntries()
        Me.BuildMaSettingsEntries()
        Me.BuildCombinedSensorSettingsEntries()
    End Sub

    ''' <summary>
    ''' Keeps the trigger sensor, trigger level and end-of-exposure delay settings in their
    ''' standard-list order; ConvertToSettingsEntry turns each into a combo box or a switch.
    ''' </summary>
    Private Sub BuildTriggerSettingsEntries()
        Dim triggerYukonSettings As IEnumerable(Of YukonSetting) = Me._lastUpdatedSettings.Where(Function(x) x.Identifier Is ItemTypes.TriggerSensor Or
                                                                                                                     x.Identifier Is ItemTypes.TriggerLevel Or
                                                                                                                     x.Identifier Is ItemTypes.EndOfExposureDelay)
        Me.TriggerSettings = New ReadOnlySettingsCollection(Me.ConvertToSettings(triggerYukonSettings.ToList()))
    End Sub

    Private Sub BuildIcSettingsEntries()
        ' Expects the standard list to contain IsICEnabled, since FirstOrDefault yields Nothing
        ' otherwise and the conversion needs a real setting.
        Dim isIcEnabled As YukonSetting = Me._lastUpdatedSettings.Where(Function(x) x.Identifier Is ItemTypes.IsICEnabled).FirstOrDefault
        ' Links the IC switch to the trigger sensor combo box, with the ion chamber as its target
        ' value.
        Dim selectOnlyWhenEnabled As EnabledBasedOnReferenceSwitchSettingsEntry = Me.ConvertToEnabledBasedOnReferenceSwitchSettingsEntry(
            isIcEnabled, ItemTypes.TriggerSensor, Sensors.IonChamber)
        Me.IcSensorSettings = New ReadOnlySettingsCollectionWithGroupLabel(New SettingsEntryBase() {selectOnlyWhenEnabled}, Sensors.IonChamber.LabelResource)
    End Sub

    Private Sub BuildDdSettingsEntries()
        Dim isDdEnabled As YukonSetting = Me._lastUpdatedSettings.Where(Function(x) x.Identifier Is ItemTypes.IsDDEnabled).FirstOrDefault
        ' Same pattern as the IC builder, with the dose diode as the target value.
        Dim selectOnlyWhenEnabled As EnabledBasedOnReferenceSwitchSettingsEntry = Me.ConvertToEnabledBasedOnReferenceSwitchSettingsEntry(
            isDdEnabled, ItemTypes.TriggerSensor, Sensors.DoseDiode)
        Me.DdSensorSettings = New ReadOnlySettingsCollectionWithGroupLabel(New SettingsEntryBase() {selectOnlyWhenEnabled}, Sensors.DoseDiode.LabelResource)
    End Sub

    Private Sub BuildMaSettingsEntries()
        Dim isMaEnabled As YukonSetting = Me._lastUpdatedSettings.Where(Function(x) x.Identifier Is ItemTypes.IsMAEnabled).FirstOrDefault
        ' Same pattern as the IC builder, with the mA sensor as the target value.
        Dim selectOnlyWhenEnabled As EnabledBasedOnReferenceSwitchSettingsEntry = Me.ConvertToEnabledBasedOnReferenceSwitchSettingsEntry(
            isMaEnabled, ItemTypes.TriggerSensor, Sensors.mA)
        Me.MaSensorSettings = New ReadOnlySettingsCollectionWithGroupLabel(New SettingsEntryBase() {selectOnlyWhenEnabled}, Sensors.mA.LabelResource)
    End Sub

    ''' <summary>
    ''' Requires the IC, DD and mA collections to be built already, because AddRange enumerates each
    ''' of them.
    ''' </summary>
    Private Sub BuildCombinedSensorSettingsEntries()
        Dim sensorSettings As List(Of SettingsEntryBase) = New List(Of SettingsEntryBase)

        sensorSettings.AddRange(Me._icSensorSettings)
        sensorSettings.AddRange(Me._ddSensorSettings)
        sensorSettings.AddRange(Me._maSensorSettings)

        Me.CombinedSensorSettings = New ReadOnlySettingsCollection(sensorSettings)
    End Sub

    ''' <summary>
    ''' Converts one-to-one and keeps the order; each element may become a combo box or a switch.
    ''' </summary>
    Private Function ConvertToSettings(ByVal lastUpdatedSettings As IList(Of YukonSetting)) As IList(Of SettingsEntryBase)
        Dim generatedSettings = New List(Of SettingsEntryBase)

        For Each element In lastUpdatedSettings
            generatedSettings.Add(Me.ConvertToSettingsEntry(element))
        Next

        Return generatedSettings
    End Function

    ''' <summary>
    ''' Builds the cases the same way as ConvertToSettingsEntry but always returns a
    ''' reference-switch entry. That entry is wired to the trigger entry whose group key equals the
    ''' reference item type's Id as text.
    ''' </summary>
    Private Function ConvertToEnabledBasedOnReferenceSwitchSettingsEntry(element As YukonSetting,
                                                                         referenceItemType As ItemType,
                                                                         targetValue As SensorType) As EnabledBasedOnReferenceSwitchSettingsEntry
        Dim identifier As SettingsGroupId = New SettingsGroupId(element.Identifier)

        ' First throws if no trigger entry has that key, so BuildTriggerSettingsEntries must
        ' include the reference item type.
        Dim ddSettings As SettingsEntryBase = Me._triggerSettings.First(Function(x) x.GroupId.Key = referenceItemType.Id.ToString)

        Dim cases As List(Of SettingCase) = New List(Of SettingCase)
        Dim selectedCase As SettingCase = Nothing

        ' A case is flagged selected when its Data equals the setting's SelectedCase. If several
        ' cases match, the last one becomes selectedCase, while each keeps its own flag.
        For Each elementCase As ValueBase In element.Cases
            Dim selected As Boolean = ReanalyzeWizardChangeSettingsStep.IsSelectedValue(element.SelectedCase, elementCase)
            Dim currentCase As SettingCase = New SettingCase(elementCase, elementCase.Data.ToString, GetLabelResource(elementCase), selected, CanChangeSettings(Me._lastState))

            cases.Add(currentCase)
            If selected Then
                selectedCase = currentCase
            End If
        Next

        ' With no match, including a Nothing SelectedCase, the first case is used; an empty Cases
        ' list makes First throw.
        If selectedCase = Nothing Then
            selectedCase = cases.First()
        End If

        ' The cast assumes the trigger entry is a combo box, which holds when the trigger sensor's
        ' first case is not a ValueOfBoolean.
        Return New EnabledBasedOnReferenceSwitchSettingsEntry(identifier, cases, selectedCase, CType(ddSettings, ComboBoxSettingsEntry), targetValue.ToString)
    End Function

    Private Function ConvertToSettingsEntry(element As YukonSetting) As SettingsEntryBase
        Dim identifier As SettingsGroupId = New SettingsGroupId(element.Identifier)

        Dim cases As List(Of SettingCase) = New List(Of SettingCase)
        Dim selectedCase As SettingCase = Nothing

        ' Selection follows the same rule as in the reference-switch conversion: Data equality
        ' with SelectedCase, and the last match wins.
        For Each elementCase As ValueBase In element.Cases
            Dim selected As Boolean = ReanalyzeWizardChangeSettingsStep.IsSelectedValue(element.SelectedCase, elementCase)
            Dim currentCase As SettingCase = New SettingCase(elementCase, elementCase.Data.ToString, GetLabelResource(elementCase), selected, CanChangeSettings(Me._lastState))

            cases.Add(currentCase)
            If selected Then
                selectedCase = currentCase
            End If
        Next

        ' Falls back to the first case when nothing matched; an empty Cases list makes First
        ' throw.
        If selectedCase = Nothing Then
            selectedCase = cases.First()
        End If

        ' Built as a combo box first and replaced by a switch when the first case is a
        ' ValueOfBoolean. For example, cases True and False give a switch, while sensor-type cases
        ' give a combo box.
        Dim settingsEntry As SettingsEntryBase = New ComboBoxSettingsEntry(identifier, cases, selectedCase)

        If TypeOf element.Cases.First Is ValueOfBoolean Then
            settingsEntry = New SwitchSettingsEntry(identifier, cases, selectedCase)
        End If

        Return settingsEntry
    End Function

    ''' <summary>
    ''' Compares the Data payloads with Equals rather than the ValueBase objects. This lets a result
    ''' read from the measurement match an equal standard case that is a different instance.
    ''' </summary>
    Private Shared Function IsSelectedValue(ByVal selected As ValueBase, ByVal item As ValueBase) As Boolean
        If selected Is Nothing Then Return False

        Return selected.Data.Equals(item.Data)
    End Function

    ''' <summary>
    ''' Each branch creates a fresh FixedLabelResourceManager, so reusing the key tempId cannot
    ''' collide across calls.
    ''' </summary>
    Private Shared Function GetLabelResource(ByVal value As ValueBase) As LabelResource
        If TypeOf value Is ValueOfSensorType Then
            Dim sensorTypeValue As ValueOfSensorType = CType(value, ValueOfSensorType)

            Return sensorTypeValue.Data.LabelResource
        ElseIf TypeOf value Is ValueOfBoolean Then
            Dim booleanValue As ValueOfBoolean = CType(value, ValueOfBoolean)
            Dim labelResourceManager As FixedLabelResourceManager = New FixedLabelResourceManager

            If booleanValue.Data Then
                labelResourceManager.AddOrSetLabel("tempId", My.Resources.KlondikeResources.KlondikeSettings_OptionEnabled)
            Else
                labelResourceManager.AddOrSetLabel("tempId", My.Resources.KlondikeResources.KlondikeSettings_OptionDisabled)
            End If

            Return labelResourceManager.LabelResource("tempId")
        ElseIf TypeOf value Is ValueWithPrecisionAndUnit(Of Double) Then
            Dim labelResourceManager As FixedLabelResourceManager = New FixedLabelResourceManager
            Dim doubleValue As ValueWithPrecisionAndUnit(Of Double) = CType(value, ValueWithPrecisionAndUnit(Of Double))

            ' For example, Data 2.5 with unit symbol s gives the label 2.5s, with no space; the
            ' interpolation formats the number with the current culture.
            labelResourceManager.AddOrSetLabel("tempId", $"{doubleValue.Data}{doubleValue.Unit.Symbol}")

            Return labelResourceManager.LabelResource("tempId")
        Else
            Dim labelResourceManager As FixedLabelResourceManager = New FixedLabelResourceManager

            labelResourceManager.AddOrSetLabel("tempId", value.Data.ToString)

            Return labelResourceManager.LabelResource("tempId")
        End If
    End Function

    ''' <summary>
    ''' Looks up the default UI state map for the state and allows editing only when its settings
    ''' menu state is CanChangeSettings.
    ''' </summary>
    Private Shared Function CanChangeSettings(ByVal state As YukonState) As Boolean
        Return KlondikeUiStateMapFactory.Default(state).SettingsMenuState = SettingsMenuState.CanChangeSettings
    End Function

    ''' <summary>
    ''' Puts the single calibration combo box under the multi-sensor label.
    ''' </summary>
    Private Sub BuildAgmsSettingsEntries()
        Dim calibrationSetting As SettingsEntryBase = Me.ConvertToSettingsEntry(Me._lastUpdatedCalibrations,
                                                                                Me._lastUpdatedSelectedCalibration)
        Me.AgmsSensorSettings = New ReadOnlySettingsCollectionWithGroupLabel(New SettingsEntryBase() {calibrationSetting}, Sensors.Multi.LabelResource)
    End Sub

    ''' <summary>
    ''' Each calibration becomes a case whose value is a ValueOfString of its Id and whose label is
    ''' its own Label text. Selection is by Id equality with selectedElement, and the
    ''' null-conditional access lets selectedElement be Nothing.
    ''' </summary>
    Private Function ConvertToSettingsEntry(ByVal elements As List(Of YukonCalibration), ByVal selectedElement As YukonCalibration) As SettingsEntryBase
        Dim identifier As SettingsGroupId = New SettingsGroupId(ItemTypes.CalibrationGuid, GetAsLabelResource(My.Resources.DeviceSettingsResources.CalibrationSettingTitle))
        Dim cases As List(Of SettingCase) = New List(Of SettingCase)
        Dim selectedCase As SettingCase = Nothing

        For Each entry In elements
            Dim selected As Boolean = entry.Id = selectedElement?.Id
            Dim currentCase As SettingCase = New SettingCase(New ValueOfString(entry.Id), entry.Id, GetAsLabelResource(entry.Label), selected, CanChangeSettings(Me._lastState))

            cases.Add(currentCase)
            If selected Then
                selectedCase = currentCase
            End If
        Next

        ' Falls back to the first calibration; an empty calibration list makes First throw.
        If selectedCase = Nothing Then
            selectedCase = cases.First()
        End If

        Return New ComboBoxSettingsEntry(identifier, cases, selectedCase)
    End Function

    Private Shared Function GetAsLabelResource(ByVal value As String) As LabelResource
        Dim labelResourceManager As FixedLabelResourceManager = New FixedLabelResourceManager

        labelResourceManager.AddOrSetLabel("tempId", value)

        Return labelResourceManager.LabelResource("tempId")
    End Function

    ''' <summary>
    ''' Presets send the library-profile measurement mode, the profile Id and an end-of-exposure
    ''' delay. Manual sends the manual mode followed by every trigger, calibration and sensor
    ''' entry's selected value. Nothing is navigated or sent unless the original measurement has a
    ''' raw data file name and _settings is non-empty.
    ''' </summary>
    Protected Overrides Sub OnNavigateToNextStep()
        If Me.IsPresetsTabSelected AndAlso Me._profileTreeViewModel.SelectedProfile IsNot Nothing Then
            Dim profileId As String = Me.ProfileTreeViewModel.SelectedProfile.Model.Id

            ' Carries the original end-of-exposure delay over to the profile run, falling back to
            ' the first standard delay when the measurement recorded none.
            Dim item As ValueBase = Me._reanalyzeWizard.OriginalMeasurement.MeasurementItemCollection.Items(ItemTypes.EndOfExposureDelay).FirstOrDefault()?.Result

            If item Is Nothing Then
                item = YukonSettingsFactory.StandardEndOfExposureDelayValues.First().Value
            End If

            Me._settings = New List(Of (ItemType, ValueBase)) From {(ItemTypes.MeasurementMode, YukonSettingsFactory.StandardMeasurementModeLibraryProfileValue),
                                                                                    (ItemTypes.LibraryProfileId, New ValueOfString(profileId)),
                                                                                    (ItemTypes.EndOfExposureDelay, item)}
        ElseIf Me.IsManualTabSelected Then
            Me._settings = New List(Of (ItemType, ValueBase)) From {(ItemTypes.MeasurementMode, YukonSettingsFactory.StandardMeasurementModeManualValue)}
            ' Appends in the order trigger, calibration, IC, DD, mA, each as its group identifier
            ' with the selected value. CombinedSensorSettings is skipped because it holds the same
            ' three sensor entries.
            Me._triggerSettings.ToList.ForEach(Sub(x) Me._settings.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))
            Me._agmsSensorSettings.ToList.ForEach(Sub(x) Me._settings.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))
            Me._icSensorSettings.ToList.ForEach(Sub(x) Me._settings.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))
            Me._ddSensorSettings.ToList.ForEach(Sub(x) Me._settings.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))
            Me._maSensorSettings.ToList.ForEach(Sub(x) Me._settings.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))
        End If

        Dim rawDataFileName As MeasurementItem = Me._reanalyzeWizard.OriginalMeasurement.MeasurementItemCollection.Items(ItemTypes.RawDataFileName).FirstOrDefault()

        ' If neither tab is selected, _settings keeps its earlier contents. Those are empty after
        ' construction or IsSelected, so this check stops the request.
        If rawDataFileName IsNot Nothing AndAlso Me._settings.Any Then
            ' Base navigation runs before the RawReplayFile entry is appended and the message is
            ' sent.
            MyBase.OnNavigateToNextStep()

            ' DirectCast requires the recorded file name result to be a ValueOfString; a new
            ' ValueOfString carrying the same text is appended.
            Dim rawDataFileNameResult As ValueOfString = New ValueOfString(DirectCast(rawDataFileName.Result, ValueOfString).Data)
            Me._settings.Add((ItemTypes.RawReplayFile, rawDataFileNameResult))

            MyBase.MessengerInstance.Send(New RequestReanalizeRawDataMessage(Me._settings))
        End If
    End Sub
End Class
End Namespace
