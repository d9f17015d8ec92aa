' Binds an AccuGold device's USB trigger and measurement settings to groups of toggle buttons for
' a settings menu, and keeps the buttons and the device in step. The constructor reads the
' device's supported trigger sources, trigger levels and end-of-exposure delays, along with its
' current wave mode, pre-pulse and dynamic stop trigger values. It builds one RelayCommand-backed
' button per option and then subscribes to the device's events. A button press writes the chosen
' value to the device, and device PropertyChanged notifications come back through
' OnDevicePropertyChanged, which moves the checked button or updates an availability flag. Each
' command's CanExecute asks whether the device connection is open, and the ion chamber source also
' needs _canTriggerOnIc; Cleanup detaches the three device handlers.
Imports System.Windows
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.Devices
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ViewModels.Device.Settings
    Public Class DeviceSettingsUsbViewModel
        Inherits DeviceSettingsViewModelBase

#Region " Fields "
        ''' <summary>
        ''' Set back to True at the start of each UpdateTrigSources run. It is cleared there when an
        ''' ion chamber is connected but the device does not list it as a trigger source. Only the
        ''' ion chamber button's CanExecute reads it, through ConnectionOpenAndCanTriggerOnIc.
        ''' </summary>
        Private _canTriggerOnIc As Boolean = True
        ''' <summary>
        ''' Captured once in the constructor and invoked by the ion chamber command's CanExecute
        ''' lambda. The answer is therefore computed each time WPF requeries the command, not cached
        ''' when the button is built.
        ''' </summary>
        Private ReadOnly _isConnectionOpenAndCanTriggerOnIc As Func(Of Boolean)
        ''' <summary>
        ''' Captured once in the constructor and invoked by every other command's CanExecute lambda.
        ''' The connection state is read on each query.
        ''' </summary>
        Private ReadOnly _connectionOpenAndCanTrigger As Func(Of Boolean)
        Private _isWaveModeAvailable As Boolean
        Private _isPrePulseModeAvailable As Boolean
        Private _isEndOfExposureDelayAvailable As Boolean
        Private _areTriggerSourcesAvailable As Boolean
        ''' <summary>
        ''' Starts True and is not read from the device in the constructor. It changes only when the
        ''' device reports IsTriggerLevelEnabled or a caller sets the public property.
        ''' </summary>
        Private _isTriggerLevelEnabled As Boolean = True
        ''' <summary>
        ''' Starts True but is overwritten from the device during InitDynamicStopTrigger.
        ''' </summary>
        Private _isDynamicStopTriggerSettingAvailable As Boolean = True
#End Region

#Region " Init "

        ''' <summary>
        ''' The two CanExecute delegates are assigned before any button is built, so a CanExecute
        ''' query during construction never finds a null field and throws. Each Init step
        ''' dereferences Device without a null check. Handlers are attached last, so no device
        ''' notification can reach a group before it has been filled.
        ''' </summary>
        Public Sub New(device As AccuGoldDeviceBase, messenger As IMessenger)
            MyBase.New(device, messenger)

            _connectionOpenAndCanTrigger = AddressOf ConnectionOpenAndCanTrigger
            _isConnectionOpenAndCanTriggerOnIc = AddressOf ConnectionOpenAndCanTriggerOnIc

            InitTrigSources()
            InitTrigLevels()
            InitDynamicStopTrigger()
            InitWaveModes()
            InitPrePulseMode()
            InitEndOfExposureDelays()

            AddEventHandler(device)
        End Sub

        ''' <summary>
        ''' Returns False when no device is set, and otherwise the device's ConnectionIsOpen. This
        ''' is the CanExecute condition for every button except the ion chamber source.
        ''' </summary>
        Private Function ConnectionOpenAndCanTrigger() As Boolean
            Dim result = False
            If Device IsNot Nothing Then
                result = Device.ConnectionIsOpen
            End If

            Return result
        End Function

        ''' <summary>
        ''' AndAlso short-circuits, so the ion chamber flag only matters once the connection is
        ''' open. Example: connection open with _canTriggerOnIc False gives False, so the ion
        ''' chamber button is shown but cannot be pressed.
        ''' </summary>
        Private Function ConnectionOpenAndCanTriggerOnIc() As Boolean
            Return ConnectionOpenAndCanTrigger() AndAlso _canTriggerOnIc
        End Function

        ''' <summary>
        ''' Subscribes this instance to the device's property changes and to its two reset
        ''' notifications. Each subscription has to be undone in RemoveEventHandler, or the device
        ''' keeps this view model reachable through the delegates.
        ''' </summary>
        Private Sub AddEventHandler(newDevice As AccuGoldDeviceBase)
            AddHandler newDevice.PropertyChanged, AddressOf OnDevicePropertyChanged
            AddHandler newDevice.TriggerSourceWasReset, AddressOf OnDeviceTriggerSourceWasReset
            AddHandler newDevice.WaveModeWasReset, AddressOf OnDeviceWaveModeWasReset
        End Sub

        ''' <summary>
        ''' AddressOf on the same method of the same instance yields an equal delegate, so these
        ''' calls detach exactly the handlers that AddEventHandler attached.
        ''' </summary>
        Private Sub RemoveEventHandler(oldDevice As AccuGoldDeviceBase)
            RemoveHandler oldDevice.PropertyChanged, AddressOf OnDevicePropertyChanged
            RemoveHandler oldDevice.TriggerSourceWasReset, AddressOf OnDeviceTriggerSourceWasReset
            RemoveHandler oldDevice.WaveModeWasReset, AddressOf OnDeviceWaveModeWasReset
        End Sub

#End Region

#Region " Cleanup "

        ''' <summary>
        ''' Detaches from the device before the base cleanup runs. Without this, a device that
        ''' outlives the menu would keep invoking these handlers on a discarded view model.
        ''' </summary>
        Public Overrides Sub Cleanup()
            RemoveEventHandler(Device)

            MyBase.Cleanup()
        End Sub

#End Region

#Region " Properties: Trigger Sources "

        ''' <summary>
        ''' Rebuilds the source buttons from the device's current list, then moves the check to
        ''' Device.TriggerSource. OnDevicePropertyChanged reruns this whole method whenever
        ''' TriggerSources changes, so the button list is replaced rather than patched.
        ''' </summary>
        Private Sub InitTrigSources()
            UpdateTrigSources(Device.TriggerSources)
            OnDeviceTriggerSourceChanged()
        End Sub

        Private Sub UpdateTrigSources(sources As IEnumerable(Of TriggerSource))
            TriggerSources.Clear()
            ' Reset before rebuilding, so a disabled ion chamber state from an earlier list does
            ' not carry over into a new list that includes the ion chamber.
            _canTriggerOnIc = True
            ' Values that AddTriggerSourceButton does not handle add no button, so Buttons.Count
            ' can be lower than the number of sources.
            For Each item In sources.ToArray()
                AddTriggerSourceButton(item)
            Next

            ' Adds an ion chamber button that cannot execute when a chamber is connected but the
            ' device does not offer it as a source. Example: sources MultiSensor and DoseDiode
            ' with a chamber connected give three buttons, the third disabled. The same list with
            ' no chamber gives two. A list that already contains IonChamber skips this branch and
            ' leaves the flag True.
            If Not sources.ToArray().Contains(TriggerSource.IonChamber) AndAlso Device.IsIonChamberConnected Then
                _canTriggerOnIc = False
                AddIonChamberSourceButton()
            End If

            ' AreTriggerSourcesAvailable has no setter, so its change is raised by hand here. An
            ' empty source list with no connected chamber yields False.
            _areTriggerSourcesAvailable = TriggerSources.Buttons.Count > 0
            RaisePropertyChanged(NameOf(AreTriggerSourcesAvailable))
        End Sub

        Public ReadOnly Property TriggerSources As New ToggleButtonGroup(Of TriggerSource)

        ''' <summary>
        ''' There is no Case Else, so any TriggerSource value not listed here adds nothing.
        ''' </summary>
        Private Sub AddTriggerSourceButton(item As TriggerSource)
            Select Case item
                Case TriggerSource.MultiSensor
                    AddMultiSensorSourceButton()
                Case TriggerSource.IonChamber
                    AddIonChamberSourceButton()
                Case TriggerSource.DAPChamber
                    AddDAPChamberSourceButton()
                Case TriggerSource.DoseDiode
                    AddDoseDiodeSourceButton()
                Case TriggerSource.DAPCheckPlus
                    AddDAPCheckPlusSourceButton()
            End Select
        End Sub

        ''' <summary>
        ''' Each source builder creates a visible, unchecked toggle whose command writes one fixed
        ''' source and whose CanExecute follows the connection. The key passed to Add is the value
        ''' that Toggle later matches against the device's value.
        ''' </summary>
        Private Sub AddMultiSensorSourceButton()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = False,
                .Label = DeviceSettingsResources.TriggerSourceMultiSensorLabel,
                .Tooltip = DeviceSettingsResources.TriggerSourceMultiSensorTooltip,
                .Command = New RelayCommand(Sub() OnSetTriggerSource(TriggerSource.MultiSensor), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            TriggerSources.Add(TriggerSource.MultiSensor, cmd)
        End Sub

        ''' <summary>
        ''' Only this button uses the ion chamber delegate, so it alone is disabled while
        ''' _canTriggerOnIc is False.
        ''' </summary>
        Private Sub AddIonChamberSourceButton()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = False,
                .Label = DeviceSettingsResources.TriggerSourceIonChamberLabel,
                .Tooltip = DeviceSettingsResources.TriggerSourceIonChamberTooltip,
                .Command = New RelayCommand(Sub() OnSetTriggerSource(TriggerSource.IonChamber), Function() _isConnectionOpenAndCanTriggerOnIc.Invoke())
            }
            TriggerSources.Add(TriggerSource.IonChamber, cmd)
        End Sub

        Private Sub AddDAPChamberSourceButton()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = False,
                .Label = DeviceSettingsResources.TriggerSourceDAPChamberLabel,
                .Tooltip = DeviceSettingsResources.TriggerSourceDAPChamberTooltip,
                .Command = New RelayCommand(Sub() OnSetTriggerSource(TriggerSource.DAPChamber), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            TriggerSources.Add(TriggerSource.DAPChamber, cmd)
        End Sub

        Private Sub AddDoseDiodeSourceButton()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = False,
                .Label = DeviceSettingsResources.TriggerSourceDoseDiodeLabel,
                .Tooltip = DeviceSettingsResources.TriggerSourceDoseDiodeTooltip,
                .Command = New RelayCommand(Sub() OnSetTriggerSource(TriggerSource.DoseDiode), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            TriggerSources.Add(TriggerSource.DoseDiode, cmd)
        End Sub

        Private Sub AddDAPCheckPlusSourceButton()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = False,
                .Label = DeviceSettingsResources.TriggerSourceDAPCheckPlusLabel,
                .Tooltip = DeviceSettingsResources.TriggerSourceDAPCheckPlusTooltip,
                .Command = New RelayCommand(Sub() OnSetTriggerSource(TriggerSource.DAPCheckPlus), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            TriggerSources.Add(TriggerSource.DAPCheckPlus, cmd)
        End Sub

        ''' <summary>
        ''' Writes to the device without moving the checked button here. The group follows only when
        ''' the device raises PropertyChanged for TriggerSource and OnDeviceTriggerSourceChanged
        ''' runs.
        ''' </summary>
        Private Sub OnSetTriggerSource(triggerSource As TriggerSource)
            Device.TriggerSource = triggerSource
            SetShortAutoHide()
        End Sub

        ''' <summary>
        ''' Shared by construction and by the PropertyChanged path, so the checked button is taken
        ''' from Device.TriggerSource rather than from the last click.
        ''' </summary>
        Private Sub OnDeviceTriggerSourceChanged()
            TriggerSources.Toggle(Device.TriggerSource)
        End Sub

#End Region

#Region " Properties: Trigger Levels "

        ''' <summary>
        ''' The level list is read from the device only here. OnDevicePropertyChanged has a case for
        ''' the selected level but none for a changed level list.
        ''' </summary>
        Private Sub InitTrigLevels()
            UpdateTrigLevels(Device.TriggerLevels)
            OnDeviceTriggerLevelChanged()
        End Sub

        ''' <summary>
        ''' Clearing first removes buttons left from an earlier list. Level values with no Case in
        ''' AddTriggerLevelButton are skipped.
        ''' </summary>
        Private Sub UpdateTrigLevels(levels As IEnumerable(Of TriggerLevel))
            TriggerLevels.Clear()
            For Each item In levels
                AddTriggerLevelButton(item)
            Next
        End Sub

        Public ReadOnly Property TriggerLevels As New ToggleButtonGroup(Of TriggerLevel)

        Private Sub AddTriggerLevelButton(item As TriggerLevel)
            Select Case item
                Case TriggerLevel.FreeRun
                    AddFreeRunLevelButton()
                Case TriggerLevel.Low
                    AddLowLevelButton()
                Case TriggerLevel.Standard
                    AddStandardLevelButton()
                Case TriggerLevel.High
                    AddHighLevelButton()
            End Select
        End Sub

        Private Sub AddFreeRunLevelButton()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = False,
                .Label = DeviceSettingsResources.TriggerLevelFreeRunLabel,
                .Tooltip = DeviceSettingsResources.TriggerLevelFreeRunTooltip,
                .Command = New RelayCommand(Sub() OnSetTriggerLevel(TriggerLevel.FreeRun), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            TriggerLevels.Add(TriggerLevel.FreeRun, cmd)
        End Sub

        ''' <summary>
        ''' Unlike the source setter, this toggles the group at once. For Low it then requests the
        ''' grounding warning before the level is written to the device, and finally shortens the
        ''' menu's auto hide. FreeRun, Standard and High show no warning.
        ''' </summary>
        Private Sub OnSetTriggerLevel(triggerLevel As TriggerLevel)
            TriggerLevels.Toggle(triggerLevel)
            If triggerLevel = TriggerLevel.Low Then
                ShowGroundingForLowTriggerHintDialog()
            End If

            Device.TriggerLevel = triggerLevel
            SetShortAutoHide()
        End Sub

        Private Sub ShowGroundingForLowTriggerHintDialog()
            ShowWarningMessage(DeviceSettingsResources.TriggerLevelLowDialogTitle, DeviceSettingsResources.TriggerLevelLowDialogBody)
        End Sub

        ''' <summary>
        ''' Moves the check to the device's level. It is called at construction and, through the
        ''' dispatcher helper, when TriggerLevel changes.
        ''' </summary>
        Private Sub OnDeviceTriggerLevelChanged()
            TriggerLevels.Toggle(Device.TriggerLevel)
        End Sub

        Private Sub AddLowLevelButton()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = False,
                .Label = DeviceSettingsResources.TriggerLevelLowLabel,
                .Tooltip = DeviceSettingsResources.TriggerLevelLowTooltip,
                .Command = New RelayCommand(Sub() OnSetTriggerLevel(TriggerLevel.Low), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            TriggerLevels.Add(TriggerLevel.Low, cmd)
        End Sub

        Private Sub AddStandardLevelButton()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = False,
                .Label = DeviceSettingsResources.TriggerLevelStandardLabel,
                .Tooltip = DeviceSettingsResources.TriggerLevelStandardTooltip,
                .Command = New RelayCommand(Sub() OnSetTriggerLevel(TriggerLevel.Standard), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            TriggerLevels.Add(TriggerLevel.Standard, cmd)
        End Sub

        Private Sub AddHighLevelButton()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = False,
                .Label = DeviceSettingsResources.TriggerLevelHighLabel,
                .Tooltip = DeviceSettingsResources.TriggerLevelHighTooltip,
                .Command = New RelayCommand(Sub() OnSetTriggerLevel(TriggerLevel.High), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            TriggerLevels.Add(TriggerLevel.High, cmd)
        End Sub

#End Region

#Region " Properties: DynamicStopTrigger "

        ''' <summary>
        ''' Both buttons are created checked, then Toggle is given the device's current value so the
        ''' group reflects the device. Availability is read from the device last.
        ''' </summary>
        Private Sub InitDynamicStopTrigger()
            AddDynamicStopTriggerEnabled()
            AddDynamicStopTriggerDisabled()
            DynamicStopTrigger.Toggle(Device.IsDynamicStopTriggerEnabled)
            OnIsDynamicStopTriggerSettingAvailableChanged()
        End Sub

        Public ReadOnly Property DynamicStopTrigger As New ToggleButtonGroup(Of Boolean)

        Private Sub AddDynamicStopTriggerEnabled()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = True,
                .Label = ViewModelResources.DynamicStopTriggerEnabledLabel,
                .Tooltip = ViewModelResources.DynamicStopTriggerEnabledLabel,
                .Command = New RelayCommand(Sub() OnSetDynamicStopTrigger(True), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            DynamicStopTrigger.Add(True, cmd)
        End Sub

        Private Sub AddDynamicStopTriggerDisabled()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = True,
                .Label = ViewModelResources.DynamicStopTriggerDisabledLabel,
                .Tooltip = ViewModelResources.DynamicStopTriggerDisabledLabel,
                .Command = New RelayCommand(Sub() OnSetDynamicStopTrigger(False), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            DynamicStopTrigger.Add(False, cmd)
        End Sub

        ''' <summary>
        ''' Toggles locally before writing, so the view changes before the device reports anything.
        ''' A later PropertyChanged from the device runs OnDeviceDynamicStopTriggerChanged with the
        ''' stored value.
        ''' </summary>
        Private Sub OnSetDynamicStopTrigger(isEnabled As Boolean)
            DynamicStopTrigger.Toggle(isEnabled)
            Device.IsDynamicStopTriggerEnabled = isEnabled
            SetShortAutoHide()
        End Sub

        Private Sub OnDeviceDynamicStopTriggerChanged()
            DynamicStopTrigger.Toggle(Device.IsDynamicStopTriggerEnabled)
        End Sub

#End Region

#Region " Properties: Wave Mode "

        ''' <summary>
        ''' Availability is read before the selection. Both come from the device and are refreshed
        ''' later through OnDevicePropertyChanged.
        ''' </summary>
        Private Sub InitWaveModes()
            AddWaveModeEnabledButton()
            AddWaveModeDisabledButton()
            OnDeviceWaveModeAvailabilityChanged()
            OnDeviceWaveModeChanged()
        End Sub

        Private Sub AddWaveModeEnabledButton()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = False,
                .Label = ViewModelResources.WaveModeEnabledLabel,
                .Tooltip = ViewModelResources.WaveModeEnabledTooltip,
                .Command = New RelayCommand(Sub() OnSetWaveMode(True), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            WaveModes.Add(True, cmd)
        End Sub

        Private Sub AddWaveModeDisabledButton()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = False,
                .Label = ViewModelResources.WaveModeDisabledLabel,
                .Tooltip = ViewModelResources.WaveModeDisabledTooltip,
                .Command = New RelayCommand(Sub() OnSetWaveMode(False), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            WaveModes.Add(False, cmd)
        End Sub

        ''' <summary>
        ''' The order is: toggle the group, write to the device, shorten the auto hide, and only
        ''' then warn. The warning appears only when enabling; turning wave mode off shows nothing.
        ''' </summary>
        Private Sub OnSetWaveMode(enabled As Boolean)
            WaveModes.Toggle(enabled)

            Device.IsIonChamberWaveModeEnabled = enabled
            SetShortAutoHide()

            If enabled Then
                ShowGroundingForWaveModeDialog()
            End If
        End Sub

        Private Sub ShowGroundingForWaveModeDialog()
            ShowWarningMessage(ViewModelResources.Toast_WaveModeOn_Title, ViewModelResources.Toast_WaveModeOn_Message)
        End Sub

        Private Sub OnDeviceWaveModeChanged()
            WaveModes.Toggle(Device.IsIonChamberWaveModeEnabled)
        End Sub

        ''' <summary>
        ''' Copies the device's support flag into IsWaveModeAvailable, whose setter raises
        ''' PropertyChanged for the view.
        ''' </summary>
        Private Sub OnDeviceWaveModeAvailabilityChanged()
            IsWaveModeAvailable = Device.IsIonChamberWaveModeSupported
        End Sub

        ''' <summary>
        ''' The setter is private, so only the device path changes this value. It raises the change
        ''' on every set, even when the value is unchanged.
        ''' </summary>
        Public Property IsWaveModeAvailable As Boolean
            Get
                Return _isWaveModeAvailable
            End Get
            Private Set(value As Boolean)
                _isWaveModeAvailable = value
                RaisePropertyChanged(NameOf(IsWaveModeAvailable))
            End Set
        End Property

        Public ReadOnly Property WaveModes As New ToggleButtonGroup(Of Boolean)

#End Region

#Region " Properties: Pre Pulse "

        ''' <summary>
        ''' The selection and IsPrePulseModeAvailable are both read from the device here.
        ''' </summary>
        Private Sub InitPrePulseMode()
            AddPrePulseModeEnabledButton()
            AddPrePulseModeDisabledButton()
            ' Toggle is given the device's stored value so the pre-pulse group starts in step with
            ' the device.
            PrePulse.Toggle(Device.IsPrePulseModeEnabled)
            OnDevicePrePulseModeAvailabilityChanged()
        End Sub

        Private Sub AddPrePulseModeEnabledButton()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = False,
                .Label = ViewModelResources.PrePulseModeEnabledLabel,
                .Tooltip = ViewModelResources.PrePulseModeEnabledTooltip,
                .Command = New RelayCommand(Sub() OnSetPrePulseMode(True), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            PrePulse.Add(True, cmd)
        End Sub

        Private Sub AddPrePulseModeDisabledButton()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = False,
                .Label = ViewModelResources.PrePulseModeDisabledLabel,
                .Tooltip = ViewModelResources.PrePulseModeDisabledTooltip,
                .Command = New RelayCommand(Sub() OnSetPrePulseMode(False), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            PrePulse.Add(False, cmd)
        End Sub

        ''' <summary>
        ''' Toggles and writes to the device, then warns only when enabling. The warning uses a
        ''' title with no body text.
        ''' </summary>
        Private Sub OnSetPrePulseMode(enabled As Boolean)
            PrePulse.Toggle(enabled)
            Device.IsPrePulseModeEnabled = enabled

            If enabled Then
                ShowPrePulseModeWarning()
            End If
        End Sub

        Private Sub ShowPrePulseModeWarning()
            ShowWarningMessage(ViewModelResources.Toast_PrePulseModeOn_Title)
        End Sub

        Public ReadOnly Property PrePulse As New ToggleButtonGroup(Of Boolean)

        ''' <summary>
        ''' Runs through the dispatcher helper when IsPrePulseModeEnabled changes on the device.
        ''' </summary>
        Private Sub OnDevicePrePulseModeChanged()
            PrePulse.Toggle(Device.IsPrePulseModeEnabled)
        End Sub

        Private Sub OnDevicePrePulseModeAvailabilityChanged()
            IsPrePulseModeAvailable = Device.IsPrePulseModeAvailable
        End Sub

        ''' <summary>
        ''' The setter is private and raises PropertyChanged on every set, including when the value
        ''' is unchanged.
        ''' </summary>
        Public Property IsPrePulseModeAvailable As Boolean
            Get
                Return _isPrePulseModeAvailable
            End Get
            Private Set(value As Boolean)
                _isPrePulseModeAvailable = value
                RaisePropertyChanged(NameOf(IsPrePulseModeAvailable))
            End Set
        End Property

#End Region

#Region " Properties: EndOfExposureDelay "


        ''' <summary>
        ''' The delay list, the selected delay and the support flag are read in that order.
        ''' Afterwards, device events refresh only the selection and the support flag, never the
        ''' list.
        ''' </summary>
        Private Sub InitEndOfExposureDelays()
            UpdateDelays(Device.EndOfExposureDelays)
            OnDeviceEndOfExposureDelayChanged()
            OnDeviceEndOfExposureDelayAvailabilityChanged()
        End Sub

        Private Sub OnDeviceEndOfExposureDelayChanged()
            EndOfExposureDelays.Toggle(Device.EndOfExposureDelay)
        End Sub

        ''' <summary>
        ''' Clears and rebuilds the delay buttons. Values with no Case in
        ''' AddEndOfExposureDelayButton add no button.
        ''' </summary>
        Private Sub UpdateDelays(levels As IEnumerable(Of EndOfExposureDelay))
            EndOfExposureDelays.Clear()
            For Each item In levels
                AddEndOfExposureDelayButton(item)
            Next
        End Sub

        Public ReadOnly Property EndOfExposureDelays As New ToggleButtonGroup(Of EndOfExposureDelay)

        Private Sub AddEndOfExposureDelayButton(item As EndOfExposureDelay)
            Select Case item
                Case EndOfExposureDelay.Minimum
                    AddEndOfExposureDelayButtonMinimum()
                Case EndOfExposureDelay.ThreeSeconds
                    AddEndOfExposureDelayButtonThree()
                Case EndOfExposureDelay.FiveSeconds
                    AddEndOfExposureDelayButtonFive()
                Case EndOfExposureDelay.EightSeconds
                    AddEndOfExposureDelayButtonEight()
            End Select
        End Sub

        Private Sub AddEndOfExposureDelayButtonMinimum()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = False,
                .Label = ViewModelResources.EndOfExposureDelayMinimumLabel,
                .Tooltip = ViewModelResources.EndOfExposureDelayMinimumTooltip,
                .Command = New RelayCommand(Sub() OnSetEndOfExposureDelay(EndOfExposureDelay.Minimum), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            EndOfExposureDelays.Add(EndOfExposureDelay.Minimum, cmd)
        End Sub

        ''' <summary>
        ''' Like the source setter, this does not toggle locally. The checked delay moves only when
        ''' the device reports EndOfExposureDelay.
        ''' </summary>
        Private Sub OnSetEndOfExposureDelay(endOfExposureDelay As EndOfExposureDelay)
            Device.EndOfExposureDelay = endOfExposureDelay
            SetShortAutoHide()
        End Sub

        Private Sub AddEndOfExposureDelayButtonThree()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = False,
                .Label = ViewModelResources.EndOfExposureDelayThreeLabel,
                .Tooltip = ViewModelResources.EndOfExposureDelayThreeTooltip,
                .Command = New RelayCommand(Sub() OnSetEndOfExposureDelay(EndOfExposureDelay.ThreeSeconds), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            EndOfExposureDelays.Add(EndOfExposureDelay.ThreeSeconds, cmd)
        End Sub

        Private Sub AddEndOfExposureDelayButtonFive()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = False,
                .Label = ViewModelResources.EndOfExposureDelayFiveLabel,
                .Tooltip = ViewModelResources.EndOfExposureDelayFiveTooltip,
                .Command = New RelayCommand(Sub() OnSetEndOfExposureDelay(EndOfExposureDelay.FiveSeconds), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            EndOfExposureDelays.Add(EndOfExposureDelay.FiveSeconds, cmd)
        End Sub

        Private Sub AddEndOfExposureDelayButtonEight()
            Dim cmd = New ToggleButtonUICommand() With {
                .IsVisible = True,
                .IsChecked = False,
                .Label = ViewModelResources.EndOfExposureDelayEightLabel,
                .Tooltip = ViewModelResources.EndOfExposureDelayEightTooltip,
                .Command = New RelayCommand(Sub() OnSetEndOfExposureDelay(EndOfExposureDelay.EightSeconds), Function() _connectionOpenAndCanTrigger.Invoke())
            }
            EndOfExposureDelays.Add(EndOfExposureDelay.EightSeconds, cmd)
        End Sub

        Private Sub OnDeviceEndOfExposureDelayAvailabilityChanged()
            IsEndOfExposureDelayAvailable = Device.IsEndOfExposureDelaySupported
        End Sub

        Public Property IsEndOfExposureDelayAvailable As Boolean
            Get
                Return _isEndOfExposureDelayAvailable
            End Get
            Private Set(value As Boolean)
                _isEndOfExposureDelayAvailable = value
                RaisePropertyChanged(NameOf(IsEndOfExposureDelayAvailable))
            End Set
        End Property

#End Region

#Region " Properties: Devices "

        ''' <summary>
        ''' Returns a fixed resource text for the USB settings page, the same for every device
        ''' instance.
        ''' </summary>
        Public Overrides ReadOnly Property DeviceName As String
            Get
                Return DeviceSettingsResources.DeviceUSBName
            End Get
        End Property

        ''' <summary>
        ''' Shadows the base Device with a cast to AccuGoldDeviceBase so that members like
        ''' TriggerSources resolve. If the base holds another type, CType throws
        ''' InvalidCastException, while Nothing passes through as Nothing.
        ''' </summary>
        Protected Shadows ReadOnly Property Device As AccuGoldDeviceBase
            Get
                Return CType(MyBase.Device, AccuGoldDeviceBase)
            End Get
        End Property

#End Region

#Region " Event Handler: AccuGoldDevice "

        ''' <summary>
        ''' Maps each device property name to its refresh step and hands that step to
        ''' DispatcherHelper.DispatchAsyncIfNecessary. Names not listed are ignored, including
        ''' IsIonChamberConnected. A chamber connected later therefore changes the source buttons
        ''' only once TriggerSources is raised.
        ''' </summary>
        Private Sub OnDevicePropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
            Select Case e.PropertyName
                Case NameOf(Device.TriggerSource)
                    DispatcherHelper.DispatchAsyncIfNecessary(Sub() OnDeviceTriggerSourceChanged())
                Case NameOf(Device.TriggerLevel)
                    DispatcherHelper.DispatchAsyncIfNecessary(Sub() OnDeviceTriggerLevelChanged())
                Case NameOf(Device.TriggerSources)
                    ' A changed source list rebuilds every source button and recomputes
                    ' _canTriggerOnIc and AreTriggerSourcesAvailable, not just the selection.
                    DispatcherHelper.DispatchAsyncIfNecessary(Sub() InitTrigSources())
                Case NameOf(Device.IsDynamicStopTriggerEnabled)
                    DispatcherHelper.DispatchAsyncIfNecessary(Sub() OnDeviceDynamicStopTriggerChanged())
                Case NameOf(Device.IsIonChamberWaveModeEnabled)
                    DispatcherHelper.DispatchAsyncIfNecessary(Sub() OnDeviceWaveModeChanged())
                Case NameOf(Device.IsIonChamberWaveModeSupported)
                    DispatcherHelper.DispatchAsyncIfNecessary(Sub() OnDeviceWaveModeAvailabilityChanged())
                Case NameOf(Device.IsPrePulseModeEnabled)
                    DispatcherHelper.DispatchAsyncIfNecessary(Sub() OnDevicePrePulseModeChanged())
                Case NameOf(Device.IsPrePulseModeAvailable)
                    DispatcherHelper.DispatchAsyncIfNecessary(Sub() OnDevicePrePulseModeAvailabilityChanged())
                Case NameOf(Device.EndOfExposureDelay)
                    DispatcherHelper.DispatchAsyncIfNecessary(Sub() OnDeviceEndOfExposureDelayChanged())
                Case NameOf(Device.IsEndOfExposureDelaySupported)
                    DispatcherHelper.DispatchAsyncIfNecessary(Sub() OnDeviceEndOfExposureDelayAvailabilityChanged())
                Case NameOf(Device.IsTriggerLevelEnabled)
                    DispatcherHelper.DispatchAsyncIfNecessary(Sub() OnDeviceIsTriggerLevelEnabledChanged())
                Case NameOf(Device.IsDynamicStopTriggerSettingAvailable)
                    DispatcherHelper.DispatchAsyncIfNecessary(Sub() OnIsDynamicStopTriggerSettingAvailableChanged())
            End Select
        End Sub

        ''' <summary>
        ''' Passed to the dispatcher helper in the same way as property changes. e.TriggerSource is
        ''' captured into the lambda.
        ''' </summary>
        Private Sub OnDeviceTriggerSourceWasReset(sender As Object, e As TriggerSourceEventArgs)
            DispatcherHelper.DispatchAsyncIfNecessary(Sub() OnTriggerSourceWasResetTo(e.TriggerSource))
        End Sub

        ''' <summary>
        ''' Only MultiSensor and DoseDiode have a reset text. For any other source the message stays
        ''' empty and is still passed to ShowInfoMessage, so what appears in that case depends on
        ''' the base class.
        ''' </summary>
        Private Sub OnTriggerSourceWasResetTo(triggerSource As TriggerSource)
            Dim message = String.Empty
            Select Case triggerSource
                Case TriggerSource.MultiSensor
                    message = ViewModelResources.DeviceMessageTriggerWasResetToAgms
                Case TriggerSource.DoseDiode
                    message = ViewModelResources.DeviceMessageTriggerWasResetToDd
            End Select

            ShowInfoMessage(message)
        End Sub

        Private Sub OnDeviceWaveModeWasReset(sender As Object, e As WaveModeEventArgs)
            DispatcherHelper.DispatchAsyncIfNecessary(Sub() OnWaveModeWasReset(e.IsWaveModeEnabled))
        End Sub

        Private Sub OnWaveModeWasReset(isWaveModeEnabled As Boolean)
            Dim message = String.Empty
            ' Only a reset that turns wave mode on has a text. A reset to off shows no message.
            If isWaveModeEnabled Then
                message = ViewModelResources.DeviceMessageWaveModeWasActivated
            End If

            If Not String.IsNullOrEmpty(message) Then ShowInfoMessage(message)
        End Sub

        ''' <summary>
        ''' Copies the device flag into the public property, whose setter raises PropertyChanged.
        ''' </summary>
        Private Sub OnDeviceIsTriggerLevelEnabledChanged()
            IsTriggerLevelEnabled = Device.IsTriggerLevelEnabled
        End Sub

        Protected Overrides Sub OnMenuIsShown()
            'no implementation needed
        End Sub

        ''' <summary>
        ''' Called once at construction from InitDynamicStopTrigger, and later each time the device
        ''' reports this setting's availability.
        ''' </summary>
        Private Sub OnIsDynamicStopTriggerSettingAvailableChanged()
            IsDynamicStopTriggerSettingAvailable = Device.IsDynamicStopTriggerSettingAvailable
        End Sub

        ''' <summary>
        ''' Unlike the other flags, this setter is public, so outside code can also change it. It
        ''' starts True and otherwise follows Device.IsTriggerLevelEnabled.
        ''' </summary>
        Public Property IsTriggerLevelEnabled As Boolean
            Get
                Return _isTriggerLevelEnabled
            End Get
            Set(value As Boolean)
                _isTriggerLevelEnabled = value
                RaisePropertyChanged(NameOf(IsTriggerLevelEnabled))
            End Set
        End Property

        ''' <summary>
        ''' The setter is private and raises PropertyChanged on every set. Its initial True is
        ''' replaced by the device value during construction.
        ''' </summary>
        Public Property IsDynamicStopTriggerSettingAvailable As Boolean
            Get
                Return _isDynamicStopTriggerSettingAvailable
            End Get
            Private Set(value As Boolean)
                _isDynamicStopTriggerSettingAvailable = value
                RaisePropertyChanged(NameOf(IsDynamicStopTriggerSettingAvailable))
            End Set
        End Property

        ''' <summary>
        ''' Read-only; its change notification is raised by UpdateTrigSources after each rebuild.
        ''' </summary>
        Public ReadOnly Property AreTriggerSourcesAvailable As Boolean
            Get
                Return _areTriggerSourcesAvailable
            End Get
        End Property
#End Region

    End Class

End Namespace
