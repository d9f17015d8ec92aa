' Shows the device's manual-measurement settings as groups of setting entries and sends the chosen
' values back through the messenger. The device settings, calibrations and state arrive as
' messenger messages and are cached in the _lastUpdated fields and _lastState. The Build methods
' turn those caches into the bound collections. Builders must run in a fixed order: the ion
' chamber, dose diode and mA entries each look up the trigger-sensor entry in TriggerSettings, and
' the combined collection copies those three groups. Apply gathers each group's selected value,
' and Cancel rebuilds from the caches and closes the menu.
Imports System.ComponentModel
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Settings
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Connection
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Settings
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ViewModels.AppMenu
    ''' <summary>
    ''' Specialized for using in the Manual Settings TabItem in the AppMenu
    ''' </summary>
    Partial Public Class AppMenuManualSettingsViewModel
        Inherits ViewModelBase

        Private Shared ReadOnly _log As Logger = New Logger(GetType(AppMenuManualSettingsViewModel).FullName)

        ''' <summary>
        ''' Supplies IsOnline, and its PropertyChanged event is re-raised as this model's IsOnline
        ''' change.
        ''' </summary>
        Private ReadOnly _yukonConnectionViewModel As YukonConnectionViewModel
        ''' <summary>
        ''' Latest device settings, seeded in the constructor with the factory's standard entries
        ''' and replaced whole by each settings message.
        ''' </summary>
        Private _lastUpdatedSettings As List(Of YukonSetting)
        ''' <summary>
        ''' Latest calibrations, seeded in the constructor with the factory's standard entries and
        ''' replaced by each calibrations message.
        ''' </summary>
        Private _lastUpdatedCalibrations As List(Of YukonCalibration)
        ''' <summary>
        ''' Nothing until the first calibrations message arrives; the calibration builder then falls
        ''' back to the first calibration.
        ''' </summary>
        Private _lastUpdatedSelectedCalibration As YukonCalibration
        ''' <summary>
        ''' _lastState starts as Unknown, so until a state message arrives,
        ''' CanChangeSettings(Unknown) decides whether entries are editable.
        ''' </summary>
        Private _lastState As YukonState = YukonState.Unknown, _triggerSettings As ReadOnlySettingsCollection, _agmsSensorSettings As ReadOnlySettingsCollectionWithGroupLabel

        Public Property TriggerSettings As ReadOnlySettingsCollection
            Get
                Return _triggerSettings
            End Get
            Private Set(value As ReadOnlySettingsCollection)
                _triggerSettings = value
                RaisePropertyChanged("TriggerSettings")
            End Set
        End Property

        Public Property AgmsSensorSettings As ReadOnlySettingsCollectionWithGroupLabel
            Get
                Return _agmsSensorSettings
            End Get
            Set(value As ReadOnlySettingsCollectionWithGroupLabel)
                _agmsSensorSettings = value
                RaisePropertyChanged("AgmsSensorSettings")
            End Set
        End Property

        Private _agmsAdditionalSettings As ReadOnlySettingsCollectionWithGroupLabel

        Public Property AgmsAdditionalSettings As ReadOnlySettingsCollectionWithGroupLabel
            Get
                Return _agmsAdditionalSettings
            End Get
            Set(value As ReadOnlySettingsCollectionWithGroupLabel)
                _agmsAdditionalSettings = value
                RaisePropertyChanged("AgmsAdditionalSettings")
            End Set
        End Property

        Private _icSensorSettings As ReadOnlySettingsCollectionWithGroupLabel

        Public Property IcSensorSettings As ReadOnlySettingsCollectionWithGroupLabel
            Get
                Return _icSensorSettings
            End Get
            Set(value As ReadOnlySettingsCollectionWithGroupLabel)
                _icSensorSettings = value
                RaisePropertyChanged("IcSensorSettings")
            End Set
        End Property

        Private _ddSensorSettings As ReadOnlySettingsCollectionWithGroupLabel

        Public Property DdSensorSettings As ReadOnlySettingsCollectionWithGroupLabel
            Get
                Return _ddSensorSettings
            End Get
            Set(value As ReadOnlySettingsCollectionWithGroupLabel)
                _ddSensorSettings = value
                RaisePropertyChanged("DdSensorSettings")
            End Set
        End Property

        Private _maSensorSettings As ReadOnlySettingsCollectionWithGroupLabel

        Public Property MaSensorSettings As ReadOnlySettingsCollectionWithGroupLabel
            Get
                Return _maSensorSettings
            End Get
            Set(value As ReadOnlySettingsCollectionWithGroupLabel)
                _maSensorSettings = value
                RaisePropertyChanged("MaSensorSettings")
            End Set
        End Property

        Private _combinedSensorsSettings As ReadOnlySettingsCollection

        Public Property CombinedSensorSettings As ReadOnlySettingsCollection
            Get
                Return _combinedSensorsSettings
            End Get
            Set(value As ReadOnlySettingsCollection)
                _combinedSensorsSettings = value
                RaisePropertyChanged("CombinedSensorSettings")
            End Set
        End Property

        ''' <summary>
        ''' Reads through to the connection view model on every get, and is re-announced when that
        ''' model reports an IsOnline change.
        ''' </summary>
        Public ReadOnly Property IsOnline As Boolean
            Get
                Return _yukonConnectionViewModel.IsOnline
            End Get
        End Property

        ''' <summary>
        ''' Recomputed from the last received state on each read; OnStateChangedMessage raises the
        ''' change notification.
        ''' </summary>
        Public ReadOnly Property AreSettingsEnabled As Boolean
            Get
                Return CanChangeSettings(_lastState)
            End Get
        End Property

        Public ReadOnly Property CancelCommand As RelayCommand

        Public ReadOnly Property ApplyCommand As RelayCommand

        ''' <summary>
        ''' The caches are seeded before RebuildAll so the view has entries before any device
        ''' message. RebuildAll runs before the commands are assigned, and before the handlers are
        ''' registered.
        ''' </summary>
        Public Sub New(messenger As IMessenger, yukonConnectionViewModel As YukonConnectionViewModel)
            MyBase.New(messenger)

            _yukonConnectionViewModel = yukonConnectionViewModel

            _lastUpdatedSettings = New List(Of YukonSetting)(YukonSettingsFactory.StandardSettingsMenuEntries)
            _lastUpdatedCalibrations = New List(Of YukonCalibration)(YukonSettingsFactory.StandardCalibrationsMenuEntries)

            ' RebuildAll needs _lastUpdatedSettings to be filled; the trigger builder inside it
            ' must also run before the sensor builders, which read _triggerSettings.
            RebuildAll()

            _CancelCommand = New RelayCommand(AddressOf OnCancelCommand)

            ' Apply is enabled only while the last state allows settings to be changed;
            ' OnStateChangedMessage re-queries it.
            _ApplyCommand = New RelayCommand(AddressOf OnApplyCommand,
                                             AddressOf CanExecuteApplyCommand)

            MessengerInstance.Register(Of YukonStateChangedMessage)(Me, AddressOf OnStateChangedMessage)
            MessengerInstance.Register(Of YukonSettingsChangedMessage)(Me, AddressOf OnSettingsChangedMessage)
            MessengerInstance.Register(Of YukonCalibrationsChangedMessage)(Me, AddressOf OnCalibrationsChangedMessage)
            MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, AddressOf OnDisplayLanguageChangedMessage)

            AddHandler _yukonConnectionViewModel.PropertyChanged, AddressOf OnYukonConnectionViewModelPropertyChanged
        End Sub

        ''' <summary>
        ''' Builds the value list in a fixed order: the manual measurement-mode value first, then
        ''' the trigger, calibration, additional, IC, DD and mA groups. For example, three trigger
        ''' settings, one calibration entry, two additional entries and one entry for each sensor
        ''' give 1+3+1+2+3 = 10 pairs. CombinedSensorSettings is not read, because it holds the IC,
        ''' DD and mA entries already added.
        ''' </summary>
        Private Sub OnApplyCommand()
            Dim values = New List(Of (ItemType, ValueBase)) From {(ItemTypes.MeasurementMode,
                                                                    YukonSettingsFactory.StandardMeasurementModeManualValue)}
            ' Each pair is the entry's group identifier and the value of its currently selected
            ' case, so user choices made in the view are what get sent.
            _triggerSettings.ToList().ForEach(Sub(x) values.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))
            _agmsSensorSettings.ToList().ForEach(Sub(x) values.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))
            _agmsAdditionalSettings.ToList().ForEach(Sub(x) values.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))
            _icSensorSettings.ToList().ForEach(Sub(x) values.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))
            _ddSensorSettings.ToList().ForEach(Sub(x) values.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))
            _maSensorSettings.ToList().ForEach(Sub(x) values.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))

            Dim msg = New SetManualSettingsAndStartMeasuringMessage(values)
            MessengerInstance.Send(msg)
        End Sub

        Private Function CanExecuteApplyCommand() As Boolean
            Return CanChangeSettings(_lastState)
        End Function

        ''' <summary>
        ''' Rebuilding from the cached device data discards any unapplied edits in the entries
        ''' before the menu is closed.
        ''' </summary>
        Private Sub OnCancelCommand()
            RebuildAll()
            MessengerInstance.Send(New CloseAppMenuMessage)
        End Sub

        Private Sub OnYukonConnectionViewModelPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
            If e.PropertyName Is NameOf(YukonConnectionViewModel.IsOnline) Then
                RaisePropertyChanged(NameOf(IsOnline))
            End If
        End Sub

        ''' <summary>
        ''' Order matters: trigger entries first, because the IC, DD and mA builders search
        ''' _triggerSettings for the trigger-sensor entry. Combined comes last, because it
        ''' concatenates the IC, DD and mA collections.
        ''' </summary>
        Private Sub RebuildAll()
            BuildTriggerSettingsEntries()
            BuildAgmsSettingsEntries()
            BuildAgmsAdditionalSettingsEntries()
            BuildIcSettingsEntries()
            BuildDdSettingsEntries()
            BuildMaSettingsEntries()
            BuildCombinedSensorSettingsEntries()
        End Sub

        ''' <summary>
        ''' Rebuilding creates new entries and label resources, so the view can show text for the
        ''' new language.
        ''' </summary>
        Private Sub OnDisplayLanguageChangedMessage(obj As DisplayLanguageChangedMessage)
            RebuildAll()
        End Sub

        ''' <summary>
        ''' Only the command state and AreSettingsEnabled are refreshed here. Entries already built
        ''' keep the editable flag they were created with until the next rebuild.
        ''' </summary>
        Private Sub OnStateChangedMessage(msg As YukonStateChangedMessage)
            _lastState = msg.Content
            ApplyCommand.RaiseCanExecuteChanged()
            RaisePropertyChanged(NameOf(AreSettingsEnabled))
        End Sub

        ''' <summary>
        ''' Rebuilds every group that comes from device settings, in the required order. The
        ''' calibration group is left alone because it is built from the calibrations cache.
        ''' </summary>
        Private Sub OnSettingsChangedMessage(msg As YukonSettingsChangedMessage)
            _log.Log(LogLevel.Trace, "Enter")
            _lastUpdatedSettings = msg.Content
            BuildTriggerSettingsEntries()
            BuildAgmsAdditionalSettingsEntries()
            BuildIcSettingsEntries()
            BuildDdSettingsEntries()
            BuildMaSettingsEntries()
            BuildCombinedSensorSettingsEntries()
        End Sub

        ''' <summary>
        ''' Caches a list copy of the calibrations together with the selected one, then rebuilds
        ''' only the calibration group.
        ''' </summary>
        Private Sub OnCalibrationsChangedMessage(msg As YukonCalibrationsChangedMessage)
            _log.Log(LogLevel.Trace, "Enter")
            _lastUpdatedCalibrations = msg.Calibrations.ToList()
            _lastUpdatedSelectedCalibration = msg.SelectedCalibration
            BuildAgmsSettingsEntries()
        End Sub

        Private Sub BuildTriggerSettingsEntries()
            ' Keeps the trigger sensor, trigger level and end-of-exposure delay settings, matching
            ' identifiers by reference with Is, in the order they appear in the cached list.
            Dim lastUpdatedTriggerSettings As IEnumerable(Of YukonSetting) = _lastUpdatedSettings.Where(Function(x) x.Identifier Is ItemTypes.TriggerSensor Or x.Identifier Is ItemTypes.TriggerLevel _
                                                                                                                        Or x.Identifier Is ItemTypes.EndOfExposureDelay)
            TriggerSettings = New ReadOnlySettingsCollection(ConvertToSettings(lastUpdatedTriggerSettings.ToList()))
        End Sub

        Private Sub BuildIcSettingsEntries()
            ' Takes the first setting whose identifier is the IC item type. The converter reads
            ' its Identifier, so the cached settings must contain it.
            Dim icSetting = _lastUpdatedSettings.Where(Function(x) x.Identifier Is ItemTypes.IsICEnabled).FirstOrDefault()
            Dim icSettingApp = ConvertToEnabledBasedOnReferenceSwitchSettingsEntry(icSetting,
                                                                                   ItemTypes.TriggerSensor,
                                                                                   Sensors.IonChamber)
            IcSensorSettings = New ReadOnlySettingsCollectionWithGroupLabel({icSettingApp}, Sensors.IonChamber.LabelResource)
        End Sub

        Private Sub BuildDdSettingsEntries()
            Dim ddSetting = _lastUpdatedSettings.Where(Function(x) x.Identifier Is ItemTypes.IsDDEnabled).FirstOrDefault()
            Dim ddSettingApp = ConvertToEnabledBasedOnReferenceSwitchSettingsEntry(ddSetting,
                                                                                   ItemTypes.TriggerSensor,
                                                                                   Sensors.DoseDiode)
            DdSensorSettings = New ReadOnlySettingsCollectionWithGroupLabel({ddSettingApp}, Sensors.DoseDiode.LabelResource)
        End Sub

        Private Sub BuildMaSettingsEntries()
            Dim maSetting = _lastUpdatedSettings.Where(Function(x) x.Identifier Is ItemTypes.IsMAEnabled).FirstOrDefault()
            Dim maSettingApp = ConvertToEnabledBasedOnReferenceSwitchSettingsEntry(maSetting,
                                                                                   ItemTypes.TriggerSensor,
                                                                                   Sensors.mA)
            MaSensorSettings = New ReadOnlySettingsCollectionWithGroupLabel({maSettingApp}, Sensors.mA.LabelResource)
        End Sub

        ''' <summary>
        ''' Concatenates the current IC, DD and mA collections in that order. It therefore has to
        ''' run after those three builders.
        ''' </summary>
        Private Sub BuildCombinedSensorSettingsEntries()
            Dim res As New List(Of SettingsEntryBase)()
            res.AddRange(_icSensorSettings)
            res.AddRange(_ddSensorSettings)
            res.AddRange(_maSensorSettings)
            CombinedSensorSettings = New ReadOnlySettingsCollection(res)
        End Sub

        ''' <summary>
        ''' Converts each setting in input order, with the editable flag taken from the current
        ''' state.
        ''' </summary>
        Private Function ConvertToSettings(lastUpdatedSettings As IList(Of YukonSetting)) As IList(Of SettingsEntryBase)
            Dim result As New List(Of SettingsEntryBase)
            For Each element In lastUpdatedSettings
                result.Add(ConvertToSettingsEntry(element))
            Next

            Return result
        End Function

        ''' <summary>
        ''' Builds a sensor's entry from its cases, marks the case that matches the device's
        ''' selected value, and links the entry to the trigger-sensor combo box together with the
        ''' sensor's string form as the target value.
        ''' </summary>
        Private Function ConvertToEnabledBasedOnReferenceSwitchSettingsEntry(element As YukonSetting,
                                                                             referenceItemType As ItemType,
                                                                             targetValue As SensorType) _
            As EnabledBasedOnReferenceSwitchSettingsEntry
            Dim groupId As New SettingsGroupId(element.Identifier)
            Dim cases As New List(Of SettingCase)
            Dim selectedCase As SettingCase = Nothing
            For Each value In element.Cases
                Dim isSelected As Boolean = IsSelectedValue(element.SelectedCase, value)
                ' Each case carries the value, its data as text, a label resource and the editable
                ' flag computed from the current state.
                Dim visualCase = New SettingCase(value, value.Data.ToString(), SettingsEntryConverter.GetLabelResource(value), isSelected, CanChangeSettings(_lastState))
                cases.Add(visualCase)
                If isSelected Then selectedCase = visualCase
            Next

            ' If no case matches the device's selection, the first case is used; a setting with no
            ' cases would make First throw.
            If selectedCase = Nothing Then selectedCase = cases.First()
            ' The trigger-sensor entry is found by comparing group keys with the reference item
            ' type's Id as text. It must exist and must be a ComboBoxSettingsEntry, or First or
            ' the CType below throws.
            Dim refSwitchEntry = _triggerSettings.Where(Function(x) x.GroupId.Key = referenceItemType.Id.ToString()).First()
            Return New EnabledBasedOnReferenceSwitchSettingsEntry(groupId,
                                                                  cases,
                                                                  selectedCase,
                                                                  CType(refSwitchEntry, ComboBoxSettingsEntry),
                                                                  targetValue.ToString())
        End Function

        Private Function ConvertToSettingsEntry(element As YukonSetting) As SettingsEntryBase
            Return SettingsEntryConverter.Convert(element, CanChangeSettings(_lastState))
        End Function

        ''' <summary>
        ''' Returns False when there is no selection. Otherwise it matches only when both Data
        ''' members refer to the same object, since Is compares references.
        ''' </summary>
        Private Shared Function IsSelectedValue(selected As ValueBase, item As ValueBase) As Boolean
            If selected Is Nothing Then Return False
            Return selected.Data Is item.Data
        End Function

        ''' <summary>
        ''' Maps the device state through the default state map, and allows editing only when that
        ''' map's settings-menu state is CanChangeSettings.
        ''' </summary>
        Private Shared Function CanChangeSettings(state As YukonState) As Boolean
            Dim stateMap = KlondikeUiStateMapFactory.Default(state)
            Return stateMap.SettingsMenuState = SettingsMenuState.CanChangeSettings
        End Function

        ''' <summary>
        ''' The calibration list becomes a single combo-box entry, shown under the Multi sensor
        ''' label.
        ''' </summary>
        Private Sub BuildAgmsSettingsEntries()
            Dim calibrationEntry As SettingsEntryBase = ConvertToSettingsEntry(_lastUpdatedCalibrations, _lastUpdatedSelectedCalibration)
            AgmsSensorSettings = New ReadOnlySettingsCollectionWithGroupLabel({calibrationEntry}, Sensors.Multi.LabelResource)
        End Sub

        Private Sub BuildAgmsAdditionalSettingsEntries()
            ' Extra-Al and No-Paddle are looked up the same way as the sensor switches and are
            ' shown together under the Multi sensor label.
            Dim extraAlSetting = _lastUpdatedSettings.Where(Function(x) x.Identifier Is ItemTypes.ExtraAl).FirstOrDefault()
            Dim extraAlEntry As SettingsEntryBase = ConvertToSettingsEntry(extraAlSetting)
            Dim noPaddleSetting = _lastUpdatedSettings.Where(Function(x) x.Identifier Is ItemTypes.NoPaddle).FirstOrDefault()
            Dim noPaddleEntry As SettingsEntryBase = ConvertToSettingsEntry(noPaddleSetting)
            AgmsAdditionalSettings =
                New ReadOnlySettingsCollectionWithGroupLabel({extraAlEntry, noPaddleEntry},
                                                             Sensors.Multi.LabelResource)
        End Sub

        ''' <summary>
        ''' Each calibration becomes a case whose value and text are its Id, with its label wrapped
        ''' as a label resource.
        ''' </summary>
        Private Function ConvertToSettingsEntry(elements As List(Of YukonCalibration), selectedElement As YukonCalibration) As SettingsEntryBase
            Dim groupId As New SettingsGroupId(ItemTypes.CalibrationGuid,
                                               GetAsLabelResource(DeviceSettingsResources.CalibrationSettingTitle))
            Dim cases As New List(Of SettingCase)
            Dim selectedCase = CType(Nothing, SettingCase)
            For Each value In elements
                ' The null-conditional keeps a missing selected calibration from throwing.
                Dim isSelected As Boolean = CBool(value.Id = selectedElement?.Id)
                Dim visualCase = New SettingCase(New ValueOfString(value.Id),
                                                 value.Id,
                                                 GetAsLabelResource(value.Label),
                                                 isSelected,
                                                 CanChangeSettings(_lastState))

                cases.Add(visualCase)
                If isSelected Then selectedCase = visualCase
            Next

            ' With no matching calibration, the first one is selected; an empty calibration list
            ' would make First throw.
            If selectedCase = Nothing Then selectedCase = cases.First()
            Return New ComboBoxSettingsEntry(groupId,
                                             cases,
                                             selectedCase)
        End Function

        ''' <summary>
        ''' Wraps plain text in a label resource. Each call uses its own new manager, so the shared
        ''' key cannot collide between calls.
        ''' </summary>
        Private Shared Function GetAsLabelResource(value As String) As LabelResource
            Dim tempLrm = New FixedLabelResourceManager()
            tempLrm.AddOrSetLabel("tempId", value)
            Return tempLrm.LabelResource("tempId")
        End Function
    End Class
End Namespace
