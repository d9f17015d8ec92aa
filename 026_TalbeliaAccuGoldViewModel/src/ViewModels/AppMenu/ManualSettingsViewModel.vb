' Backs a dialog where the user picks manual measurement settings for the connected device:
' trigger, per-sensor switches, calibration and extra options. Each group is a settings
' collection. It is rebuilt from the latest device settings and calibrations, which arrive as
' messenger messages; until the first message, the factory standard entries are used. A map from
' item type to the collection holding its entry lets an incoming settings list be shown in the
' dialog and lets the current choice be exported as a link. Applying sends the chosen list out as
' a message and closes the dialog, while the device state received by message decides whether
' settings may be changed. Build order matters: trigger settings must exist before the sensor
' switches, the single-sensor groups before the combined group, and every group before the map.
Imports System.Windows.Input
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Settings
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel.AppUri
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Hub
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Connection
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Settings
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.AccuGold.Definitions.Units.Mapper

Namespace ViewModels.AppMenu
    Public Class ManualSettingsViewModel
        Inherits ViewModelBase

        ''' <summary>
        ''' One logger shared by all instances, used for trace entries on device updates and for
        ''' warnings about unknown setting types in ShowSettings.
        ''' </summary>
        Private Shared ReadOnly _log As Logger = New Logger(GetType(ManualSettingsViewModel).FullName)

        ''' <summary>
        ''' Source of the online flag; its PropertyChanged event is relayed as this view model's
        ''' IsOnline.
        ''' </summary>
        Private ReadOnly _yukonConnectionViewModel As YukonConnectionViewModel
        ''' <summary>
        ''' Injected so the clipboard can be replaced; the short constructor supplies a
        ''' ClipboardWrapper.
        ''' </summary>
        Private ReadOnly _clipboard As IWrapTheClipboard

        ''' <summary>
        ''' Latest settings from the device, starting as the standard menu entries. Kept current
        ''' even while settings are pinned, so a later RebuildAll shows the newest values.
        ''' </summary>
        Private _lastUpdatedSettings As List(Of YukonSetting)
        Private _lastUpdatedCalibrations As List(Of YukonCalibration)
        ''' <summary>
        ''' Stays Nothing until the first calibrations message arrives, and is passed as such to the
        ''' calibration converter.
        ''' </summary>
        Private _lastUpdatedSelectedCalibration As YukonCalibration
        ''' <summary>
        ''' When True, device updates are only stored and the displayed groups are left untouched.
        ''' </summary>
        Private _pinSettings As Boolean
        ''' <summary>
        ''' Starts Offline, so the Apply button and AreSettingsEnabled follow the offline state's
        ''' settings-menu rule until a state message arrives.
        ''' </summary>
        Private _lastState As YukonState = YukonState.Offline


        Public Sub New(messenger As IMessenger, yukonConnectionViewModel As YukonConnectionViewModel)
            ' Uses the real clipboard wrapper; the other overload accepts a different one.
            Me.New(messenger, yukonConnectionViewModel, New ClipboardWrapper())
        End Sub

        Public Sub New(messenger As IMessenger, yukonConnectionViewModel As YukonConnectionViewModel, clipboard As IWrapTheClipboard)
            MyBase.New(messenger)

            _yukonConnectionViewModel = yukonConnectionViewModel
            _clipboard = clipboard

            ' Copies of the standard entries give the build methods data before any device message
            ' has arrived.
            _lastUpdatedSettings = New List(Of YukonSetting)(YukonSettingsFactory.StandardSettingsMenuEntries)
            _lastUpdatedCalibrations = New List(Of YukonCalibration)(YukonSettingsFactory.StandardCalibrationsMenuEntries)

            ' Builds all groups and the map before the commands and handlers are set up, so every
            ' bound collection is already filled when the view first reads it.
            RebuildAll()

            _CancelCommand = New RelayCommand(AddressOf OnCancelCommand)
            ' The Apply button is enabled by CanExecuteApplyCommand, which is queried again on
            ' every state message.
            _ApplyCommand = New RelayCommand(AddressOf OnApplyCommand, AddressOf CanExecuteApplyCommand)

            _AddToProfileFavoritesCommand = New RelayCommand(AddressOf OnAddToProfileFavoritesCommand)
            _CopyLinkCommand = New RelayCommand(AddressOf OnCopyLinkCommand)

            ' Register for settings & calibration changes from Yukon:
            MessengerInstance.Register(Of YukonStateChangedMessage)(Me, AddressOf OnStateChangedMessage) ' Receive state in order to decide which buttons to enable/disable

            ' Device updates refresh only the groups they feed. Settings rebuild most groups,
            ' while calibrations rebuild only the calibration group.
            MessengerInstance.Register(Of YukonSettingsChangedMessage)(Me, AddressOf OnSettingsChangedMessage)
            MessengerInstance.Register(Of YukonCalibrationsChangedMessage)(Me, AddressOf OnCalibrationsChangedMessage)

            ' A language switch rebuilds everything so that labels are read again from the
            ' resources.
            MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, AddressOf OnDisplayLanguageChangedMessage)

            MessengerInstance.Register(Of ShowManualSettingsMessage)(Me, AddressOf OnShowManualSettingsMessage)
            MessengerInstance.Register(Of ViewSettingsInManualSettingsMessage)(Me, AddressOf OnViewSettingsInManualSettingsMessage)
            ' Also receives the message this view model sends in OnApplyCommand, so the dialog
            ' keeps showing what was applied.
            MessengerInstance.Register(Of SetManualSettingsAndStartMeasuringMessage)(Me, AddressOf OnSetManualSettingsAndStartMeasuringMessage)

            AddHandler _yukonConnectionViewModel.PropertyChanged, AddressOf OnYukonConnectionViewModelPropertyChanged
        End Sub

#Region "Combined sensor setting"
        ''' <summary>
        ''' Maps each item type that can be shown or exported to the collection holding its entry;
        ''' several types may share one collection, as the three trigger types share
        ''' TriggerSettings. Rebuilt after each group rebuild, because the groups are replaced by
        ''' new objects and the map would otherwise point at the old ones.
        ''' </summary>
        Private ReadOnly _itemTypeToSettingsCollectionMap As Dictionary(Of ItemType, ReadOnlySettingsCollection) = New Dictionary(Of ItemType, ReadOnlySettingsCollection)

#Region "Data triggering & Baseline"
        Private _triggerSettings As ReadOnlySettingsCollection

        ''' <summary>
        ''' Trigger sensor, trigger level and end-of-exposure delay.
        ''' ConvertToEnabledBasedOnReferenceSwitchSettingsEntry reads the trigger sensor entry from
        ''' here, so this group must be built before the sensor switches.
        ''' </summary>
        Public Property TriggerSettings As ReadOnlySettingsCollection
            Get
                Return _triggerSettings
            End Get
            Private Set
                _triggerSettings = Value
                RaisePropertyChanged(NameOf(TriggerSettings))
            End Set
        End Property

#End Region

#Region "AgsSensor"
        Private _agmsSensorSettings As ReadOnlySettingsCollectionWithGroupLabel

        Public Property AgmsSensorSettings As ReadOnlySettingsCollectionWithGroupLabel
            Get
                Return _agmsSensorSettings
            End Get
            Set
                _agmsSensorSettings = Value
                RaisePropertyChanged(NameOf(AgmsSensorSettings))
            End Set
        End Property
#End Region

#Region "Additional"
        Private _agmsAdditionalSettings As ReadOnlySettingsCollectionWithGroupLabel

        Public Property AgmsAdditionalSettings As ReadOnlySettingsCollectionWithGroupLabel
            Get
                Return _agmsAdditionalSettings
            End Get
            Set
                _agmsAdditionalSettings = Value
                RaisePropertyChanged(NameOf(AgmsAdditionalSettings))
            End Set
        End Property

#End Region

#Region "Ic sensor"
        Private _icSensorSettings As ReadOnlySettingsCollectionWithGroupLabel

        Public Property IcSensorSettings As ReadOnlySettingsCollectionWithGroupLabel
            Get
                Return _icSensorSettings
            End Get
            Set
                _icSensorSettings = Value
                RaisePropertyChanged(NameOf(IcSensorSettings))
            End Set
        End Property

#End Region

#Region "Ic Additional"
        Private _icAdditionalSettings As ReadOnlySettingsCollectionWithGroupLabel

        Public Property IcAdditionalSettings As ReadOnlySettingsCollectionWithGroupLabel
            Get
                Return _icAdditionalSettings
            End Get
            Set
                _icAdditionalSettings = Value
                RaisePropertyChanged(NameOf(IcAdditionalSettings))
            End Set
        End Property

#End Region

#Region "Dd sensor"
        Private _ddSensorSettings As ReadOnlySettingsCollectionWithGroupLabel

        Public Property DdSensorSettings As ReadOnlySettingsCollectionWithGroupLabel
            Get
                Return _ddSensorSettings
            End Get
            Set
                _ddSensorSettings = Value
                RaisePropertyChanged(NameOf(DdSensorSettings))
            End Set
        End Property

#End Region

#Region "Ma sensor"
        Private _maSensorSettings As ReadOnlySettingsCollectionWithGroupLabel

        Public Property MaSensorSettings As ReadOnlySettingsCollectionWithGroupLabel
            Get
                Return _maSensorSettings
            End Get
            Set
                _maSensorSettings = Value
                RaisePropertyChanged(NameOf(MaSensorSettings))
            End Set
        End Property

#End Region

#Region "All Sensor"
        Private _combinedSensorsSettings As ReadOnlySettingsCollection

        ''' <summary>
        ''' Holds the same entry objects as IcSensorSettings, DdSensorSettings and MaSensorSettings,
        ''' so a change made through either view is seen in both. Neither BuildSettingsList nor the
        ''' map reads it, so those entries are collected only once.
        ''' </summary>
        Public Property CombinedSensorSettings As ReadOnlySettingsCollection
            Get
                Return _combinedSensorsSettings
            End Get
            Set
                _combinedSensorsSettings = Value
                RaisePropertyChanged(NameOf(CombinedSensorSettings))
            End Set
        End Property
#End Region


#End Region

#Region "Bindings to other view models"

        Public ReadOnly Property IsOnline As Boolean
            Get
                Return _yukonConnectionViewModel.IsOnline
            End Get
        End Property

        ''' <summary>
        ''' Raised again on each state message, because it depends on the stored state rather than
        ''' on a property with its own notification.
        ''' </summary>
        Public ReadOnly Property AreSettingsEnabled As Boolean
            Get
                Return CanChangeSettings(_lastState)
            End Get
        End Property


#End Region

#Region "Commands"

        Private _CancelCommand As RelayCommand

        Public ReadOnly Property CancelCommand As RelayCommand
            Get
                Return _CancelCommand
            End Get
        End Property

        Private _ApplyCommand As RelayCommand

        Public ReadOnly Property ApplyCommand As RelayCommand
            Get
                Return _ApplyCommand
            End Get
        End Property

        Private _AddToProfileFavoritesCommand As RelayCommand

        Public ReadOnly Property AddToProfileFavoritesCommand As RelayCommand
            Get
                Return _AddToProfileFavoritesCommand
            End Get
        End Property

        Private _CopyLinkCommand As RelayCommand

        Public ReadOnly Property CopyLinkCommand As RelayCommand
            Get
                Return _CopyLinkCommand
            End Get
        End Property

#End Region

#Region "Private members, helpers: Commands"

        ''' <summary>
        ''' Builds the current selection and a default title, then asks the user for a title through
        ''' a toast. The confirm action sends the settings with the entered title as a new profile
        ''' favorite. The list is built before the toast opens, so the saved profile holds the
        ''' choices made at that moment.
        ''' </summary>
        Private Sub OnAddToProfileFavoritesCommand()
            Dim listOfSelectedSettings = BuildSettingsList()
            Dim defaultTitle = BuildSettingsProfileTitle(listOfSelectedSettings)
            Dim toast = New ToastUserInput(
                My.Resources.ViewModelResources.Toast_SetSettingsProfileTitle_Title,
                Sub(newTitle) MessengerInstance.Send(New AddMeasuringSettingsSetMessage(listOfSelectedSettings, newTitle)),
                My.Resources.ViewModelResources.Toast_DefaultPrimaryActionName_Text,
                Nothing,
                My.Resources.ViewModelResources.Toast_DefaultCancelActionName_Text,
                defaultTitle
            )
            MessengerInstance.Send(New ShowToastMessage(toast))
        End Sub

        ''' <summary>
        ''' Joins up to three parts with commas: the enabled sensors joined by plus signs, then the
        ''' trigger level, then the delay. Example: with IC and MA switched on, trigger level 5 and
        ''' delay 2, the title is IC+MA, Trig 5, Delay 2. With no sensor switched on, the first part
        ''' is dropped and the title reads Trig 5, Delay 2.
        ''' </summary>
        Private Shared Function BuildSettingsProfileTitle(settingsList As List(Of (ItemType, ValueBase))) As String
            Dim builder As List(Of String) = New List(Of String)
            ' Name 1. PART: IC , DD, MA
            Dim sensors As List(Of String) = New List(Of String)
            If settingsList.Any(Function(x) x.Item1 Is ItemTypes.IsICEnabled AndAlso x.Item2.Data = True) Then
                sensors.Add("IC")
            End If
            If settingsList.Any(Function(x) x.Item1 Is ItemTypes.IsDDEnabled AndAlso x.Item2.Data = True) Then
                sensors.Add("DD")
            End If
            If settingsList.Any(Function(x) x.Item1 Is ItemTypes.IsMAEnabled AndAlso x.Item2.Data = True) Then
                sensors.Add("MA")
            End If
            If sensors.Any Then
                builder.Add(String.Join("+", sensors))
            End If
            ' 2. part Trig. level
            builder.Add("Trig " & settingsList.Where(Function(x) x.Item1 Is ItemTypes.TriggerLevel).FirstOrDefault.Item2.Data.ToString)
            ' 3. part Delay
            builder.Add("Delay " & settingsList.Where(Function(x) x.Item1 Is ItemTypes.EndOfExposureDelay).FirstOrDefault.Item2.Data.ToString)
            Return String.Join(", ", builder)
        End Function

        ''' <summary>
        ''' Sends the selected list for listeners to apply and start measuring, then closes the
        ''' dialog. The settings message goes out before the close message.
        ''' </summary>
        Private Sub OnApplyCommand()
            Dim listOfSelectedSettings = BuildSettingsList()
            Dim msg As SetManualSettingsAndStartMeasuringMessage = New SetManualSettingsAndStartMeasuringMessage(listOfSelectedSettings)
            MessengerInstance.Send(msg)

            ' Close dialog
            MessengerInstance.Send(New CloseMeasuringSettingsDialogMessage())
        End Sub

        ''' <summary>
        ''' Collects each available selected entry as a pair of item type and value, always led by
        ''' the manual measurement mode. Groups are taken in this order: trigger, calibration,
        ''' multi-sensor extras, IC switch, IC extras, DD, then MA.
        ''' </summary>
        Private Function BuildSettingsList() As List(Of (ItemType, ValueBase))
            ' Mode + Data + Sensors
            Dim listOfSelectedSettings As New List(Of (ItemType, ValueBase)) From {
                (ItemTypes.MeasurementMode, YukonSettingsFactory.StandardMeasurementModeManualValue)
            }

            ' Entries whose selected case is unavailable are left out. The pair uses the entry's
            ' group identifier as the item type.
            TriggerSettings.Where(Function(x) x.SelectedEntry.IsAvailable).ToList().ForEach(Sub(x) listOfSelectedSettings.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))
            AgmsSensorSettings.Where(Function(x) x.SelectedEntry.IsAvailable).ToList().ForEach(Sub(x) listOfSelectedSettings.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))
            AgmsAdditionalSettings.Where(Function(x) x.SelectedEntry.IsAvailable).ToList().ForEach(Sub(x) listOfSelectedSettings.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))

            IcSensorSettings.Where(Function(x) x.SelectedEntry.IsAvailable).ToList().ForEach(Sub(x) listOfSelectedSettings.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))
            IcAdditionalSettings.Where(Function(x) x.SelectedEntry.IsAvailable).ToList().ForEach(Sub(x) listOfSelectedSettings.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))
            DdSensorSettings.Where(Function(x) x.SelectedEntry.IsAvailable).ToList().ForEach(Sub(x) listOfSelectedSettings.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))
            MaSensorSettings.Where(Function(x) x.SelectedEntry.IsAvailable).ToList().ForEach(Sub(x) listOfSelectedSettings.Add((x.GroupId.Identifier, x.SelectedEntry.Value)))

            Return listOfSelectedSettings
        End Function

        ''' <summary>
        ''' Same rule as AreSettingsEnabled, based on the last state received.
        ''' </summary>
        Private Function CanExecuteApplyCommand() As Boolean
            Return CanChangeSettings(_lastState)
        End Function

        ' Cancel command:
        ' 1 - Abort new settings
        ' 2 - Close dialog
        Private Sub OnCancelCommand()
            ' Rebuilding from the stored device data discards any selections the user made since,
            ' even while settings are pinned.
            RebuildAll()
            MessengerInstance.Send(New CloseMeasuringSettingsDialogMessage())
        End Sub

        Private Sub OnCopyLinkCommand()
            CopyLinkToClipboard()
            ShowCopyLinkSuccessToast()
        End Sub

        ''' <summary>
        ''' Reads the selected value of every mapped item type and turns the set into a
        ''' manual-settings link. The null-conditional chain yields Nothing when a collection is
        ''' missing or holds no entry for the key, and that Nothing is still added to the
        ''' dictionary.
        ''' </summary>
        Private Sub CopyLinkToClipboard()
            Dim settings As Dictionary(Of ItemType, ValueBase) = New Dictionary(Of ItemType, ValueBase)

            For Each kvp In _itemTypeToSettingsCollectionMap
                Dim settingValue As ValueBase = kvp.Value?.FirstOrDefault(Function(x) x.GroupId.Identifier Is kvp.Key)?.SelectedEntry.Value
                ' Convert SensorType back to corresponding single value
                If TypeOf settingValue Is ValueOfSensorType Then
                    Dim sensorTypeValue = CType(settingValue, ValueOfSensorType)
                    settingValue = New ValueOfString(SensorDictionary.Default.GetSensorKey(sensorTypeValue.Data))
                End If
                settings.Add(kvp.Key, settingValue)
            Next

            Dim manualSettingsUri As ApplyManualSettingsUri = New ApplyManualSettingsUri(settings)

            _clipboard.Clear()
            _clipboard.SetText(manualSettingsUri.ToString())
        End Sub

        Private Sub ShowCopyLinkSuccessToast()
            Dim toast As ToastSuccess = New ToastSuccess(
                My.Resources.ViewModelResources.ManualSettingsLinkCopiedSuccessDialog_Title,
                My.Resources.ViewModelResources.ManualSettingsLinkCopiedSuccessDialog_Body,
                ToastClosingMode.AutoHide()
            )
            MessengerInstance.Send(New ShowToastMessage(toast))
        End Sub

#End Region

#Region "Private members, helpers: Messages & Property listener(s)"

        Private Sub OnYukonConnectionViewModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
            ' Only IsOnline is relayed; other property changes of the connection view model are
            ' ignored.
            If e.PropertyName Is NameOf(YukonConnectionViewModel.IsOnline) Then
                RaisePropertyChanged(NameOf(IsOnline))
            End If
        End Sub

        ''' <summary>
        ''' Order matters. The IC, DD and MA switches look up the trigger sensor entry in
        ''' TriggerSettings, the combined group reads the three single-sensor groups, and the map
        ''' takes all groups, so each step needs the ones before it.
        ''' </summary>
        Private Sub RebuildAll()
            BuildTriggerSettingsEntries()
            BuildAgmsSettingsEntries()
            BuildAgmsAdditionalSettingsEntries()
            BuildIcSettingsEntries()
            BuildIcAdditionalSettingsEntries()
            BuildDdSettingsEntries()
            BuildMaSettingsEntries()
            BuildCombinedSensorSettingsEntries()

            BuildItemTypeToSettingsMap()
        End Sub

        Private Sub OnDisplayLanguageChangedMessage(obj As DisplayLanguageChangedMessage)
            RebuildAll()
        End Sub

        ' Mesage from "Calibration. sett." view:
        '   - When user clicks on icon in a list of Measurement points
        Private Sub OnShowManualSettingsMessage(msg As ShowManualSettingsMessage)
            ' Only stores the flag. It takes effect on the next settings or calibrations message
            ' and holds until another show message changes it.
            _pinSettings = msg.PinSettings
        End Sub

        ' Message from "Profile" --> print card view, when clicks on i icon
        Private Sub OnViewSettingsInManualSettingsMessage(msg As ViewSettingsInManualSettingsMessage)
            ShowSettings(msg.Settings)
        End Sub

        Private Sub OnSetManualSettingsAndStartMeasuringMessage(msg As SetManualSettingsAndStartMeasuringMessage)
            ShowSettings(msg.Settings)
        End Sub

        ''' <summary>
        ''' For each incoming pair, selects the matching case in the displayed entry. Item types
        ''' absent from the map, such as the measurement mode, ExtraAl or NoPaddle, make the
        ''' dictionary lookup throw KeyNotFoundException. That exception is logged and skipped, so
        ''' the remaining settings are still shown.
        ''' </summary>
        Private Sub ShowSettings(settings As List(Of (ItemType, ValueBase)))
            For Each setting In settings
                Try
                    ' Setting per setting
                    Dim setting1 = setting ' Local copy for lambda
                    ' The map gives the collection, and the entry within it is found by its group
                    ' identifier, because one collection may hold several item types.
                    Dim settingEntry = _itemTypeToSettingsCollectionMap(setting1.Item1).FirstOrDefault(Function(x) x.GroupId.Identifier Is setting1.Item1)
                    If TypeOf settingEntry Is ComboBoxSettingsEntry Then
                        ' Cases are matched by comparing their CaseId text with the value's Data
                        ' as text; for example, a trigger level whose Data is 5 selects the case
                        ' whose CaseId is 5.
                        Dim matchingCase As SettingCase = CType(settingEntry, ComboBoxSettingsEntry).Entries.FirstOrDefault(Function(x) x.CaseId.Equals(setting1.Item2.Data.ToString()))
                        ' A CaseId of Nothing means no case matched, so the current selection is
                        ' kept.
                        If matchingCase.CaseId IsNot Nothing Then
                            settingEntry.SelectedEntry = matchingCase
                        End If
                    ElseIf TypeOf settingEntry Is SwitchSettingsEntry Then
                        ' Switch entries take the value's data directly as their checked state.
                        CType(settingEntry, SwitchSettingsEntry).IsChecked = setting1.Item2.Data
                    End If
                Catch ex As KeyNotFoundException
                    ' Setting type is not defined, skip
                    _log.Warn("Ignoring unknown manual setting type!", ex)
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Stores the state and re-evaluates both the Apply command and AreSettingsEnabled, since
        ''' both read it.
        ''' </summary>
        Private Sub OnStateChangedMessage(msg As YukonStateChangedMessage)
            _lastState = msg.Content
            ApplyCommand.RaiseCanExecuteChanged()
            RaisePropertyChanged(NameOf(AreSettingsEnabled))
        End Sub

        ''' <summary>
        ''' Always keeps the new settings, then rebuilds every group fed by settings. The
        ''' calibration group is skipped because it depends only on calibrations. The map is rebuilt
        ''' last because the groups are now new objects.
        ''' </summary>
        Private Sub OnSettingsChangedMessage(msg As YukonSettingsChangedMessage)
            _log.Log(LogLevel.Trace, "Enter")
            _lastUpdatedSettings = msg.Content

            If _pinSettings Then
                ' Skip all updates. Settings are pinned
                Return
            End If

            BuildTriggerSettingsEntries()
            BuildAgmsAdditionalSettingsEntries()
            BuildIcSettingsEntries()
            BuildIcAdditionalSettingsEntries()
            BuildDdSettingsEntries()
            BuildMaSettingsEntries()
            BuildCombinedSensorSettingsEntries()

            BuildItemTypeToSettingsMap()
        End Sub

        ''' <summary>
        ''' Keeps a copy of the calibrations and the selected calibration, then rebuilds only the
        ''' calibration group and the map.
        ''' </summary>
        Private Sub OnCalibrationsChangedMessage(msg As YukonCalibrationsChangedMessage)
            _log.Log(LogLevel.Trace, "Enter")
            _lastUpdatedCalibrations = msg.Calibrations.ToList()
            _lastUpdatedSelectedCalibration = msg.SelectedCalibration

            If _pinSettings Then
                ' Skip all updates. Settings are pinned
                Return
            End If

            BuildAgmsSettingsEntries()

            BuildItemTypeToSettingsMap()
        End Sub

#End Region

#Region "Private members, helpers: Build SettingsCollections & Map for each Sensor-Setting"
#Region "Save manual settings in Profiles"
        'Manual Settings
        '     1) Delta T, END MEAS DELAY, TRIG LVL    -> Trigger & Baseline
        '     2) Indiv. sensor settings;  OFF/ON;  Active,  `
        '             WAVE MODE,  ENDURADOSE, slow  rise
        '     3) All excluding  RAD Level & INTPR
        Private Sub BuildTriggerSettingsEntries()
            ' Each of the three entries comes from the device settings, or from the standard
            ' entries marked unavailable when the device has not reported it.
            Dim triggerSensor As SettingsEntryBase = BuildSettingsEntry(ItemTypes.TriggerSensor)
            Dim triggerLevel As SettingsEntryBase = BuildSettingsEntry(ItemTypes.TriggerLevel)
            Dim endOfExposureDelay As SettingsEntryBase = BuildSettingsEntry(ItemTypes.EndOfExposureDelay)

            TriggerSettings = New ReadOnlySettingsCollection(New SettingsEntryBase() {triggerSensor, triggerLevel, endOfExposureDelay})
        End Sub

        ''' <summary>
        ''' Builds the IC on/off switch, tied to the trigger sensor entry with the ion chamber as
        ''' target value. TriggerSettings must already be current.
        ''' </summary>
        Private Sub BuildIcSettingsEntries()
            Dim setting = _lastUpdatedSettings.FirstOrDefault(Function(x) x.Identifier Is ItemTypes.IsICEnabled)
            Dim settingsEntry As EnabledBasedOnReferenceSwitchSettingsEntry = ConvertToEnabledBasedOnReferenceSwitchSettingsEntry(setting, ItemTypes.TriggerSensor, Sensors.IonChamber)

            IcSensorSettings = New ReadOnlySettingsCollectionWithGroupLabel(New SettingsEntryBase() {settingsEntry}, Sensors.IonChamber.LabelResource)
        End Sub

        ''' <summary>
        ''' Same as the IC switch, with the dose diode as target value.
        ''' </summary>
        Private Sub BuildDdSettingsEntries()
            Dim setting = _lastUpdatedSettings.FirstOrDefault(Function(x) x.Identifier Is ItemTypes.IsDDEnabled)
            Dim settingsEntry As EnabledBasedOnReferenceSwitchSettingsEntry = ConvertToEnabledBasedOnReferenceSwitchSettingsEntry(setting, ItemTypes.TriggerSensor, Sensors.DoseDiode)

            DdSensorSettings = New ReadOnlySettingsCollectionWithGroupLabel(New SettingsEntryBase() {settingsEntry}, Sensors.DoseDiode.LabelResource)
        End Sub

        ''' <summary>
        ''' Same as the IC switch, with the mA sensor as target value.
        ''' </summary>
        Private Sub BuildMaSettingsEntries()
            Dim setting = _lastUpdatedSettings.FirstOrDefault(Function(x) x.Identifier Is ItemTypes.IsMAEnabled)
            Dim settingsEntry As EnabledBasedOnReferenceSwitchSettingsEntry = ConvertToEnabledBasedOnReferenceSwitchSettingsEntry(setting, ItemTypes.TriggerSensor, Sensors.mA)

            MaSensorSettings = New ReadOnlySettingsCollectionWithGroupLabel(New SettingsEntryBase() {settingsEntry}, Sensors.mA.LabelResource)
        End Sub

        ''' <summary>
        ''' Reads the backing fields of the three single-sensor groups, so those groups must be
        ''' built first; a group that is Nothing would make AddRange throw.
        ''' </summary>
        Private Sub BuildCombinedSensorSettingsEntries()
            Dim result As List(Of SettingsEntryBase) = New List(Of SettingsEntryBase)()
            result.AddRange(_icSensorSettings)
            result.AddRange(_ddSensorSettings)
            result.AddRange(_maSensorSettings)
            CombinedSensorSettings = New ReadOnlySettingsCollection(result)
        End Sub

        ''' <summary>
        ''' Cleared and refilled so that every key points at the current group objects. Only the
        ''' item types listed here can be shown by ShowSettings or exported by CopyLinkToClipboard.
        ''' </summary>
        Private Sub BuildItemTypeToSettingsMap()
            _itemTypeToSettingsCollectionMap.Clear()
            ' 1) Trigger & baseline
            _itemTypeToSettingsCollectionMap.Add(ItemTypes.TriggerSensor, TriggerSettings)
            _itemTypeToSettingsCollectionMap.Add(ItemTypes.TriggerLevel, TriggerSettings)
            _itemTypeToSettingsCollectionMap.Add(ItemTypes.EndOfExposureDelay, TriggerSettings)
            ' 2) Ags sensor
            _itemTypeToSettingsCollectionMap.Add(ItemTypes.CalibrationGuid, AgmsSensorSettings)
            ' 3) Ic sensor
            _itemTypeToSettingsCollectionMap.Add(ItemTypes.IsICEnabled, IcSensorSettings)
            ' 4) DD sensor
            _itemTypeToSettingsCollectionMap.Add(ItemTypes.IsDDEnabled, DdSensorSettings)
            ' 5) MA sensor
            _itemTypeToSettingsCollectionMap.Add(ItemTypes.IsMAEnabled, MaSensorSettings)
            ' 6) Ic additional
            _itemTypeToSettingsCollectionMap.Add(ItemTypes.IsSlowRiseWaveModeEnabled, IcAdditionalSettings)
            _itemTypeToSettingsCollectionMap.Add(ItemTypes.IsDAPModeEnabled, IcAdditionalSettings)
        End Sub

        ''' <summary>
        ''' Turns one device setting into a switch entry. Each case becomes a SettingCase carrying
        ''' its data as text for the id, a label, and whether it equals the device's selected case.
        ''' The trigger sensor entry and the target sensor name are passed along with the cases.
        ''' </summary>
        Private Function ConvertToEnabledBasedOnReferenceSwitchSettingsEntry(element As YukonSetting, referenceItemType As ItemType, targetValue As SensorType) As EnabledBasedOnReferenceSwitchSettingsEntry
            Dim available As Boolean = True
            Dim groupId As SettingsGroupId = New SettingsGroupId(element.Identifier)
            Dim cases As List(Of SettingCase) = New List(Of SettingCase)
            Dim selected As SettingCase = Nothing
            For Each yukonCase In element.Cases
                Dim result = IsSelectedValue(element.SelectedCase, yukonCase)
                Dim setCase As SettingCase = New SettingCase(yukonCase, yukonCase.Data.ToString(), GetLabelResource(yukonCase), result, available)
                cases.Add(setCase)
                If result Then
                    selected = setCase
                End If
            Next

            ' Selection falls back to the first case when the device reported no selected case or
            ' none of the cases matched; with no cases at all, First throws.
            If selected = Nothing Then selected = cases.First() ' Take first entry, if no valid solution is available

            ' Finds the reference entry by comparing its group key with the reference item type's
            ' Id as text; First throws if TriggerSettings has no such entry.
            Dim referenceSwitch As ComboBoxSettingsEntry = _triggerSettings.First(Function(x) x.GroupId.Key = referenceItemType.Id.ToString())
            Return New EnabledBasedOnReferenceSwitchSettingsEntry(groupId, cases, selected, referenceSwitch, targetValue.ToString())
        End Function

        ''' <summary>
        ''' With no selected case, nothing counts as selected. Otherwise the two Data values are
        ''' compared with Is, which tests reference identity rather than value equality.
        ''' </summary>
        Private Shared Function IsSelectedValue(selected As ValueBase, item As ValueBase) As Boolean
            If selected Is Nothing Then
                Return False
            End If

            Return selected.Data Is item.Data
        End Function

        ''' <summary>
        ''' Picks a label by value type. Sensor types use their own label resource, and Booleans use
        ''' the enabled or disabled resource text. Doubles with a unit give their number followed by
        ''' the unit symbol; for example, Data 2.5 with symbol s gives 2.5s. Any other value uses
        ''' its Data as text. A new manager is created on each call, so the shared tempId key never
        ''' clashes.
        ''' </summary>
        Private Shared Function GetLabelResource(value As ValueBase) As LabelResource
            If TypeOf value Is ValueOfSensorType Then
                Return CType(value, ValueOfSensorType).Data.LabelResource
            ElseIf TypeOf value Is ValueOfBoolean Then
                Dim booleanValue As ValueOfBoolean = CType(value, ValueOfBoolean)
                Dim labelResourceManager As FixedLabelResourceManager = New FixedLabelResourceManager()
                If booleanValue.Data Then
                    labelResourceManager.AddOrSetLabel(
                    "tempId", My.Resources.KlondikeResources.KlondikeSettings_OptionEnabled)
                Else
                    labelResourceManager.AddOrSetLabel(
                    "tempId", My.Resources.KlondikeResources.KlondikeSettings_OptionDisabled)
                End If
                Return labelResourceManager.LabelResource("tempId")
            ElseIf TypeOf value Is ValueWithPrecisionAndUnit(Of Double) Then
                Dim labelResourceManager As FixedLabelResourceManager = New FixedLabelResourceManager()
                Dim valueWithUnit As ValueWithPrecisionAndUnit(Of Double) = CType(value, ValueWithPrecisionAndUnit(Of Double))
                labelResourceManager.AddOrSetLabel("tempId", valueWithUnit.Data.ToString() & valueWithUnit.Unit.Symbol)
                Return labelResourceManager.LabelResource("tempId")
            Else
                Dim labelResourceManager As FixedLabelResourceManager = New FixedLabelResourceManager()
                labelResourceManager.AddOrSetLabel("tempId", value.Data.ToString())
                Return labelResourceManager.LabelResource("tempId")
            End If
        End Function

#End Region

        ''' <summary>
        ''' Looks the state up in the default UI state map; settings count as changeable only when
        ''' that state's settings-menu state is CanChangeSettings.
        ''' </summary>
        Private Shared Function CanChangeSettings(state As YukonState) As Boolean
            Dim stateDefinition = KlondikeUiStateMapFactory.Default(state)
            Return stateDefinition.SettingsMenuState = SettingsMenuState.CanChangeSettings
        End Function

        ''' <summary>
        ''' Builds the calibration entry from the latest calibrations and the selected calibration,
        ''' always marked available.
        ''' </summary>
        Private Sub BuildAgmsSettingsEntries()
            Const available As Boolean = True
            Dim settingsEntry As SettingsEntryBase = CalibrationSettingEntryConverter.Convert(_lastUpdatedCalibrations, _lastUpdatedSelectedCalibration, available)

            AgmsSensorSettings = New ReadOnlySettingsCollectionWithGroupLabel(New SettingsEntryBase() {
                settingsEntry
            }, Sensors.Multi.LabelResource)
        End Sub

        ''' <summary>
        ''' The ExtraAl and NoPaddle options share the multi-sensor group label.
        ''' </summary>
        Private Sub BuildAgmsAdditionalSettingsEntries()
            Dim extraAl As SettingsEntryBase = BuildSettingsEntry(ItemTypes.ExtraAl)
            Dim noPaddle As SettingsEntryBase = BuildSettingsEntry(ItemTypes.NoPaddle)

            AgmsAdditionalSettings = New ReadOnlySettingsCollectionWithGroupLabel(New SettingsEntryBase() {
                extraAl,
                noPaddle
            }, Sensors.Multi.LabelResource)
        End Sub

        ''' <summary>
        ''' The slow-rise wave mode and DAP mode switches are grouped under the ion chamber label.
        ''' </summary>
        Private Sub BuildIcAdditionalSettingsEntries()
            Dim slowRise As SettingsEntryBase = BuildSettingsEntry(ItemTypes.IsSlowRiseWaveModeEnabled)
            Dim endurdose As SettingsEntryBase = BuildSettingsEntry(ItemTypes.IsDAPModeEnabled)

            IcAdditionalSettings = New ReadOnlySettingsCollectionWithGroupLabel(New SettingsEntryBase() {
                slowRise,
                endurdose
            }, Sensors.IonChamber.LabelResource)
        End Sub

        ''' <summary>
        ''' Transforms yukonSetting to SettingsEntryBase.
        ''' </summary>
        ''' <param name="settingsId">SettingId from the settings.</param>
        ''' <returns>Transformed setting entry.</returns>
        Private Function BuildSettingsEntry(settingsId As ItemType) As SettingsEntryBase
            Dim available As Boolean = True
            ' A setting the device did not report is taken from the standard entries and marked
            ' unavailable; if neither source has it, Nothing is passed to the converter.
            Dim setting = _lastUpdatedSettings.FirstOrDefault(Function(x) x.Identifier Is settingsId)
            If setting Is Nothing Then
                available = False
                setting = YukonSettingsFactory.StandardSettingsMenuEntries.FirstOrDefault(Function(x) x.Identifier Is settingsId)
            End If

            Return SettingsEntryConverter.Convert(setting, available)
        End Function

#End Region

    End Class
End Namespace
