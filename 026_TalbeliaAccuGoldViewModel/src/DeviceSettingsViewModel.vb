' Presents the settings of one AccuGold device as groups of toggle buttons, along with flags that
' say which groups are available and whether the current setup deviates from the standard one. The
' groups are trigger source, trigger level, dynamic stop trigger, wave mode, pre-pulse mode and
' end-of-exposure delay. At run time the device comes from ViewModelLocator, and each group is
' filled from the device's lists and toggled to the device's current value. After that, the
' device's PropertyChanged and connection events keep the groups and flags in step. Button
' commands write the chosen value back to the device, and most of them also start a timer that
' hides the panel. In design mode no device is used and every enum value gets a button.
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.Devices
Public Class DeviceSettingsViewModel
    Inherits ViewModelBase

    ''' <summary>
    ''' These are the property names passed to RaisePropertyChanged. Each must equal the name of the
    ''' property it announces, or bindings to that property are not refreshed. Three of them are
    ''' also compared against the device's PropertyChanged names in DevicePropertyChanged.
    ''' </summary>
    Public Const CanChangePN As String = "CanChange"
    Public Const IsOfflinePN As String = "IsOffline"
    Public Const DeviatesFromStandardSettingPN = "DeviatesFromStandardSetting"
    Public Const IsStandardSettingsPN = "IsStandardSettings"
    Public Const IsWaveModeAvailablePN = "IsWaveModeAvailable"
    Public Const IsPrePulseModeAvailablePN = "IsPrePulseModeAvailable"
    Public Const IsVisiblePN = "IsVisible"
    Public Const IsHiddenPN = "IsHidden"
    Public Const AreTriggerSourcesAvailablePN As String = "AreTriggerSourcesAvailable"
    Public Const IsEndOfExposureDelayAvailablePN As String = "IsEndOfExposureDelayAvailable"
    Public Const IsTriggerLevelEnabledPN As String = "IsTriggerLevelEnabled"
    Public Const IsDynamicStopTriggerSettingAvailablePN As String = "IsDynamicStopTriggerSettingAvailable"

#Region "Properties"

    ''' <summary>
    ''' This is the device whose events are wired through the Handles clauses below. It is assigned
    ''' in GetDevice, and every runtime lambda and handler reads it, so the runtime code assumes
    ''' GetDevice has already run.
    ''' </summary>
    Private WithEvents _device As AccuGoldDeviceBase
    Private _isVisible As Boolean = False
    Private _toggleVisibilityCommand As RelayCommand
    ''' <summary>
    ''' Backs CanChange and is read by ConnectionOpenAndCanTrigger, the CanExecute test of every
    ''' button except the ion chamber source.
    ''' </summary>
    Private _canTriggger As Boolean = True
    ''' <summary>
    ''' UpdateTrigSources sets this to False when it shows an ion chamber button that the device
    ''' does not list as a source. IsConnectionOpenAndCanTriggerOnIc then makes that button not
    ''' executable.
    ''' </summary>
    Private _canTriggerOnIc As Boolean = True
    ''' <summary>
    ''' Starts True, so the view reports offline until the first ConnectionStateChanged event
    ''' arrives.
    ''' </summary>
    Private _isOffline As Boolean = True
    Private _deviatesFromStandardSetting As Boolean
    ''' <summary>
    ''' A single timer object shared by the short auto-hide (argument 2) and the long one (argument
    ''' 6). Both schedule AutoHideSettings on it.
    ''' </summary>
    Private _settingsAutoHide As New FutureTask

    Public Property IsVisible() As Boolean
        Get
            Return _isVisible
        End Get
        Private Set(ByVal value As Boolean)
            _isVisible = value
            ' IsHidden is also raised because it is computed from the same field and has no setter
            ' of its own.
            RaisePropertyChanged(IsVisiblePN)
            RaisePropertyChanged(IsHiddenPN)
        End Set
    End Property

    Public ReadOnly Property IsHidden() As Boolean
        Get
            Return Not (_isVisible)
        End Get
    End Property

    Public ReadOnly Property ToggleVisibilityCommand() As RelayCommand
        Get
            Return _toggleVisibilityCommand
        End Get
    End Property

    Public Property CanChange() As Boolean
        Get
            Return _canTriggger
        End Get
        Private Set(ByVal value As Boolean)
            _canTriggger = value
            RaisePropertyChanged(CanChangePN)
        End Set
    End Property

    Public Property IsOffline() As Boolean
        Get
            Return _isOffline
        End Get
        Private Set(ByVal value As Boolean)
            _isOffline = value
            RaisePropertyChanged(IsOfflinePN)
        End Set
    End Property

    Public Property DeviatesFromStandardSetting() As Boolean
        Get
            Return _deviatesFromStandardSetting
        End Get
        Private Set(ByVal value As Boolean)
            ' UpdateDeviationFromStandard writes this field directly and raises the same two names
            ' itself, which gives the same notifications as this setter.
            _deviatesFromStandardSetting = value
            RaisePropertyChanged(DeviatesFromStandardSettingPN)
            RaisePropertyChanged(IsStandardSettingsPN)
        End Set
    End Property

    Public ReadOnly Property IsStandardSettings() As Boolean
        Get
            Return Not (_deviatesFromStandardSetting)
        End Get
    End Property

#End Region

#Region "TriggerSource"

    ''' <summary>
    ''' True when the last rebuild of the trigger source group produced at least one button.
    ''' AreTriggerSourcesAvailable has no setter, so every rebuild announces the change by hand.
    ''' </summary>
    Private _areTriggerSourcesAvailable As Boolean
    ''' <summary>
    ''' Button group bound by the view, keyed by TriggerSource. Its contents are cleared and
    ''' refilled on each rebuild of the source list.
    ''' </summary>
    Private _triggerSources As New ToggleButtonGroup(Of TriggerSource)
    Public ReadOnly Property TriggerSources() As ToggleButtonGroup(Of TriggerSource)
        Get
            Return _triggerSources
        End Get
    End Property

#End Region

#Region "dynamic stop trigger"

    ''' <summary>
    ''' Holds two buttons keyed True and False, added once by InitDynamicStopTrigger and never
    ''' rebuilt.
    ''' </summary>
    Private _dynamicStopTrigger As New ToggleButtonGroup(Of Boolean)
    Public ReadOnly Property DynamicStopTrigger() As ToggleButtonGroup(Of Boolean)
        Get
            Return _dynamicStopTrigger
        End Get
    End Property

    Private _isDynamicStopTriggerSettingAvailable As Boolean
    Public Property IsDynamicStopTriggerSettingAvailable() As Boolean
        Get
            Return _isDynamicStopTriggerSettingAvailable
        End Get
        Private Set(ByVal value As Boolean)
            _isDynamicStopTriggerSettingAvailable = value
            RaisePropertyChanged(IsDynamicStopTriggerSettingAvailablePN)
        End Set
    End Property

#End Region

#Region "TriggerLevel"

    Private _triggerLevels As New ToggleButtonGroup(Of TriggerLevel)
    Public ReadOnly Property TriggerLevels() As ToggleButtonGroup(Of TriggerLevel)
        Get
            Return _triggerLevels
        End Get
    End Property

    ''' <summary>
    ''' Starts True. At run time it changes only when the device raises IsTriggerLevelEnabled,
    ''' because InitRunTime does not copy the device's value.
    ''' </summary>
    Private _isTriggerLevelEnabled As Boolean = True

    Public Property IsTriggerLevelEnabled() As Boolean
        Get
            Return _isTriggerLevelEnabled
        End Get
        Set(ByVal value As Boolean)
            ' The public setter only stores and notifies; it does not forward the value to the
            ' device.
            _isTriggerLevelEnabled = value
            RaisePropertyChanged(IsTriggerLevelEnabledPN)
        End Set
    End Property
#End Region

#Region "Wave Mode"

    Private _isWaveModeAvailable As Boolean

    Public Property IsWaveModeAvailable() As Boolean
        Get
            Return _isWaveModeAvailable
        End Get
        Private Set(ByVal value As Boolean)
            _isWaveModeAvailable = value
            RaisePropertyChanged(IsWaveModeAvailablePN)
        End Set
    End Property

    ''' <summary>
    ''' Keyed by True for the enabled button and False for the disabled one. The Boolean passed to
    ''' Toggle selects between them.
    ''' </summary>
    Private _waveModes As New ToggleButtonGroup(Of Boolean)

    Public ReadOnly Property WaveModes() As ToggleButtonGroup(Of Boolean)
        Get
            Return _waveModes
        End Get
    End Property

    Public ReadOnly Property AreTriggerSourcesAvailable As Boolean
        Get
            Return _areTriggerSourcesAvailable
        End Get
    End Property
#End Region


#Region "Pre Pulse Mode"

    Private _isPrePulseModeAvailable As Boolean

    Public Property IsPrePulseModeAvailable() As Boolean
        Get
            Return _isPrePulseModeAvailable
        End Get
        Private Set(ByVal value As Boolean)
            _isPrePulseModeAvailable = value
            RaisePropertyChanged(IsPrePulseModeAvailablePN)
        End Set
    End Property


    Private _prePulse As New ToggleButtonGroup(Of Boolean)

    Public ReadOnly Property PrePulse() As ToggleButtonGroup(Of Boolean)
        Get
            Return _prePulse
        End Get
    End Property


#End Region

#Region "End of Exposure Delay"

    Private _endOfExposureDelays As New ToggleButtonGroup(Of EndOfExposureDelay)

    Public ReadOnly Property EndOfExposureDelays() As ToggleButtonGroup(Of EndOfExposureDelay)
        Get
            Return _endOfExposureDelays
        End Get
    End Property

    Private _isEndOfExposureDelayAvailable As Boolean

    Public Property IsEndOfExposureDelayAvailable As Boolean
        Get
            Return _isEndOfExposureDelayAvailable
        End Get
        Private Set(ByVal value As Boolean)
            _isEndOfExposureDelayAvailable = value
            RaisePropertyChanged(IsEndOfExposureDelayAvailablePN)
        End Set
    End Property

#End Region

#Region "Initialization"

    ''' <summary>
    ''' IsInDesignMode, inherited from ViewModelBase, chooses between fixed sample state for the
    ''' designer and the live device wiring.
    ''' </summary>
    Public Sub New()
        If IsInDesignMode Then
            InitDesignTime()
        Else
            InitRunTime()
        End If
    End Sub

    ''' <summary>
    ''' Every flag that gates a group is set to True, and each group gets one button per enum value.
    ''' The fields are written directly, so no notifications are raised.
    ''' </summary>
    Private Sub InitDesignTime()
        _canTriggger = True
        _isVisible = True
        _isOffline = True
        _isPrePulseModeAvailable = True
        _isEndOfExposureDelayAvailable = True
        _isTriggerLevelEnabled = True
        _isDynamicStopTriggerSettingAvailable = True

        ' There is no device at design time, so these CanExecute tests read only the local flags
        ' and skip any connection check.
        ConnectionOpenAndCanTrigger = _
            Function()
                Return _canTriggger
            End Function

        IsConnectionOpenAndCanTriggerOnIc = _
            Function()
                Return _canTriggerOnIc
            End Function

        InitDesignTimeSources()
        InitDesignTimeLevels()
        InitDesignTimeDynamicStopTrigger()
        InitDesignTimeWaveMode()
        InitDesignTimeEndOfExposureDelays()
    End Sub


#Region "design time Trigger Sources"

    Private Sub InitDesignTimeSources()
        Dim items As New List(Of TriggerSource)
        ' [Enum].GetValues yields every declared member. Members with no matching case in
        ' AddTriggerSourceButton get no button.
        items.AddRange([Enum].GetValues(GetType(TriggerSource)))

        UpdateDesignTimeTrigSources(items)

        _triggerSources.Toggle(TriggerSource.MultiSensor)
    End Sub

    ''' <summary>
    ''' Design-time counterpart of UpdateTrigSources. It leaves out the device lookup for a
    ''' connected ion chamber, so _canTriggerOnIc stays True.
    ''' </summary>
    Private Sub UpdateDesignTimeTrigSources(
                triggerSources As IEnumerable(Of TriggerSource))
        _triggerSources.Clear()
        _canTriggerOnIc = True

        For Each triggerSource As TriggerSource In triggerSources
            AddTriggerSourceButton(triggerSource)
        Next

        _areTriggerSourcesAvailable = _triggerSources.Buttons.Count > 0
        RaisePropertyChanged(AreTriggerSourcesAvailablePN)
    End Sub
#End Region

#Region "DesignTime Levels"

    Private Sub InitDesignTimeLevels()
        Dim items As New List(Of TriggerLevel)
        items.AddRange([Enum].GetValues(GetType(TriggerLevel)))

        ' Reuses the runtime UpdateTrigLevels, which needs no device because the levels are passed
        ' in.
        UpdateTrigLevels(items)

        _triggerLevels.Toggle(TriggerLevel.Standard)
    End Sub

#End Region

#Region "DesignTime DynamicStopTrigger"


    Private Sub InitDesignTimeDynamicStopTrigger()
        AddDynamicStopTriggerEnabled()
        AddDynamicStopTriggerDisabled()
        _dynamicStopTrigger.Toggle(True)
    End Sub

#End Region

#Region "DesignTime Wave Mode"

    Private Sub InitDesignTimeWaveMode()
        ' Assigned to the field, so no notification is raised here.
        _isWaveModeAvailable = True

        AddWaveModeEnabledButton()
        AddWaveModeDisabledButton()

        _waveModes.Toggle(False)
        _prePulse.Toggle(False)
    End Sub

#End Region

#Region "DesignTime End of Exposure Delays"

    Private Sub InitDesignTimeEndOfExposureDelays()
        Dim items As New List(Of EndOfExposureDelay)
        items.AddRange([Enum].GetValues(GetType(EndOfExposureDelay)))

        UpdateDelays(items)

        _endOfExposureDelays.Toggle(EndOfExposureDelay.Delay1)
    End Sub


#End Region

    ''' <summary>
    ''' GetDevice must run first because the lambdas and every Init step read _device.
    ''' Initialization then goes through each group, and InitCommands comes last.
    ''' </summary>
    Private Sub InitRunTime()
        GetDevice()

        ' The lambdas read _device.ConnectionIsOpen and the flag each time CanExecute is asked.
        ' Commands built once therefore follow later changes to the connection and to
        ' _canTriggerOnIc without being re-created.
        ConnectionOpenAndCanTrigger = _
            Function()
                Return _device.ConnectionIsOpen AndAlso
                        _canTriggger
            End Function

        IsConnectionOpenAndCanTriggerOnIc = _
            Function()
                Return _device.ConnectionIsOpen AndAlso
                        _canTriggerOnIc
            End Function

        ' InitTrigSources computes the deviation flag. It runs before InitWaveModes, so
        ' _isWaveModeAvailable is still False at that point and wave mode is not counted in that
        ' first computation. InitWaveModes recomputes it once availability is known.
        InitTrigSources()
        InitTrigLevels()
        InitDynamicStopTrigger()
        InitWaveModes()
        ' InitPrePulseMode only adds and toggles buttons. IsPrePulseModeAvailable stays False
        ' until the device raises IsPrePulseModeAvailable.
        InitPrePulseMode()
        InitEndOfExposureDelays()
        ' Runs only at run time; at design time ToggleVisibilityCommand returns Nothing.
        InitCommands()
    End Sub

#End Region

#Region "Runtime"

#Region "Device"
    ''' <summary>
    ''' Set in InitDesignTime or InitRunTime and read by the CanExecute part of the button commands.
    ''' The first serves every button except the ion chamber source; the second serves only that
    ''' button.
    ''' </summary>
    Private ConnectionOpenAndCanTrigger As Func(Of Boolean)
    Private IsConnectionOpenAndCanTriggerOnIc As Func(Of Boolean)

    Private Sub GetDevice()
        _device = ViewModelLocator.Device
    End Sub

    Private Sub DeviceConnectionStateChanged(
                sender As Object,
                e As DeviceConnectionStateChangedEventArgs) _
                Handles _device.ConnectionStateChanged
        ' Copies the inverted connection state into IsOffline through DispatchAsyncIfNecessary
        ' rather than inline.
        DispatcherHelper.DispatchAsyncIfNecessary(
                Sub()
                    IsOffline = Not (e.ConnectionIsOpen)
                End Sub)
    End Sub


    Private Sub DevicePropertyChanged(
                sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) _
                Handles _device.PropertyChanged

        ' Maps each device property name to the method that refreshes the matching group or flag,
        ' and every reaction goes through DispatchAsyncIfNecessary. Names not listed are ignored.
        ' The cases using this class's PN constants match only while those strings equal the
        ' device's property names, so renaming a constant breaks that mapping.
        Select Case e.PropertyName
            Case "TriggerSource"
                DispatcherHelper.DispatchAsyncIfNecessary(
                        Sub()
                            OnDeviceTriggerSourceChanged()
                        End Sub)
            Case "TriggerLevel"
                DispatcherHelper.DispatchAsyncIfNecessary(
                        Sub()
                            OnDeviceTriggerLevelChanged()
                        End Sub)
            Case "TriggerSources"
                DispatcherHelper.DispatchAsyncIfNecessary(
                        Sub()
                            ' A new source list rebuilds the whole group, not just the checked
                            ' button, and then re-toggles and recomputes the deviation flag.
                            InitTrigSources()
                        End Sub)
            Case "IsDynamicStopTriggerEnabled"
                DispatcherHelper.DispatchAsyncIfNecessary(
                        Sub()
                            OnDeviceDynamicStopTriggerChanged()
                        End Sub)
            Case "IsIonChamberWaveModeEnabled"
                DispatcherHelper.DispatchAsyncIfNecessary(
                        Sub()
                            OnDeviceWaveModeChanged()
                        End Sub)
            Case "IsIonChamberWaveModeSupported"
                DispatcherHelper.DispatchAsyncIfNecessary(
                        Sub()
                            OnDeviceWaveModeAvailabilityChanged()
                        End Sub)
            Case "IsPrePulseModeEnabled"
                DispatcherHelper.DispatchAsyncIfNecessary(
                        Sub()
                            OnDevicePrePulseModeChanged()
                        End Sub)
            Case IsPrePulseModeAvailablePN
                DispatcherHelper.DispatchAsyncIfNecessary(
                        Sub()
                            OnDevicePrePulseModeAvailabilityChanged()
                        End Sub)
            Case "EndOfExposureDelay"
                DispatcherHelper.DispatchAsyncIfNecessary(
                        Sub()
                            OnDeviceEndOfExposureDelayChanged()
                        End Sub)
            Case "IsEndOfExposureDelaySupported"
                DispatcherHelper.DispatchAsyncIfNecessary(
                        Sub()
                            OnDeviceEndOfExposureDelayAvailabilityChanged()
                        End Sub)
            Case IsTriggerLevelEnabledPN
                DispatcherHelper.DispatchAsyncIfNecessary(
                        Sub()
                            OnDeviceIsTriggerLevelEnabledChanged()
                        End Sub)
            Case IsDynamicStopTriggerSettingAvailablePN
                DispatcherHelper.DispatchAsyncIfNecessary(
                        Sub()
                            OnIsDynamicStopTriggerSettingAvailableChanged()
                        End Sub)
        End Select
    End Sub

#End Region

#Region "TriggerSource"

    ''' <summary>
    ''' The group is rebuilt before toggling so that a button keyed by the device's current source
    ''' exists when Toggle is called.
    ''' </summary>
    Private Sub InitTrigSources()
        InvokeUpdateTrigSources()
        OnDeviceTriggerSourceChanged()
    End Sub

    Private Sub InvokeUpdateTrigSources()
        DispatcherHelper.DispatchInvokeIfNecessary(
            Sub()
                UpdateTrigSources(_device.TriggerSources)
            End Sub)
    End Sub

    ''' <summary>
    ''' Rebuilds the source buttons from the given list and resets _canTriggerOnIc to True on every
    ''' call. If the list lacks IonChamber but an ion chamber is connected, the chamber button is
    ''' still appended last and made non-executable. Example: the list {MultiSensor, DoseDiode} with
    ''' a chamber connected gives three buttons, the last one disabled, and
    ''' AreTriggerSourcesAvailable True. An empty list with no chamber gives zero buttons and False.
    ''' </summary>
    Private Sub UpdateTrigSources(triggerSources As IEnumerable(Of TriggerSource))
        _triggerSources.Clear()
        _canTriggerOnIc = True
        For Each triggerSource As TriggerSource In triggerSources
            AddTriggerSourceButton(triggerSource)
        Next
        If (Not (triggerSources.Contains(TriggerSource.IonChamber))) AndAlso
            (_device.IsIonChamberConnected) Then
            _canTriggerOnIc = False
            AddIonChamberSourceButton()
        End If

        _areTriggerSourcesAvailable = _triggerSources.Buttons.Count > 0
        RaisePropertyChanged(AreTriggerSourcesAvailablePN)
    End Sub

    ''' <summary>
    ''' Enum values without a case here add no button.
    ''' </summary>
    Private Sub AddTriggerSourceButton(item As TriggerSource)
        Select Case item
            Case TriggerSource.MultiSensor
                AddMultiSensorSourceButton()
            Case TriggerSource.IonChamber
                AddIonChamberSourceButton()
            Case TriggerSource.DoseDiode
                AddDoseDiodeSourceButton()
        End Select
    End Sub

    ''' <summary>
    ''' Each Add method builds a visible, unchecked button whose command calls the matching setter
    ''' and whose CanExecute defers to a shared lambda. The button is keyed in its group by the same
    ''' value later passed to Toggle.
    ''' </summary>
    Private Sub AddMultiSensorSourceButton()
        Dim item As New ToggleButtonUICommand
        item.IsVisible = True
        item.IsChecked = False
        item.Label = My.Resources.ViewModelResources.TriggerSourceMultiSensorLabel
        item.Tooltip = My.Resources.ViewModelResources.TriggerSourceMultiSensorTooltip

        item.Command = New RelayCommand(
            Sub()
                OnSetTriggerSource(TriggerSource.MultiSensor)
            End Sub,
            Function()
                Return ConnectionOpenAndCanTrigger.Invoke
            End Function)
        _triggerSources.Add(TriggerSource.MultiSensor, item)
    End Sub

    Private Sub AddIonChamberSourceButton()
        Dim item As New ToggleButtonUICommand
        item.IsVisible = True
        item.IsChecked = False
        item.Label = My.Resources.ViewModelResources.TriggerSourceIonChamberLabel
        item.Tooltip = My.Resources.ViewModelResources.TriggerSourceIonChamberTooltip

        item.Command = New RelayCommand(
            Sub()
                OnSetTriggerSource(TriggerSource.IonChamber)
            End Sub,
            Function()
                Return IsConnectionOpenAndCanTriggerOnIc.Invoke
            End Function)

        _triggerSources.Add(TriggerSource.IonChamber, item)
    End Sub

    Private Sub AddDoseDiodeSourceButton()
        Dim item As New ToggleButtonUICommand
        item.IsVisible = True
        item.IsChecked = False
        item.Label = My.Resources.ViewModelResources.TriggerSourceDoseDiodeLabel
        item.Tooltip = My.Resources.ViewModelResources.TriggerSourceDoseDiodeTooltip
        item.Command = New RelayCommand(
            Sub()
                OnSetTriggerSource(TriggerSource.DoseDiode)
            End Sub,
            Function()
                Return ConnectionOpenAndCanTrigger.Invoke
            End Function)
        _triggerSources.Add(TriggerSource.DoseDiode, item)
    End Sub

    ''' <summary>
    ''' Only writes the device. The checked button changes when the device reports TriggerSource
    ''' through DevicePropertyChanged, and that path also recomputes the deviation flag.
    ''' </summary>
    Private Sub OnSetTriggerSource(triggerSource As TriggerSource)
        _device.TriggerSource = triggerSource
        SetShortAutoHide()
    End Sub

    ''' <summary>
    ''' 2 is the short delay, against 6 in SetLongAutoHide. Every button setter except the pre-pulse
    ''' one calls this.
    ''' </summary>
    Private Sub SetShortAutoHide()
        _settingsAutoHide.SetTask(AddressOf AutoHideSettings, 2)
    End Sub

    ''' <summary>
    ''' Hides the panel only when it is visible, so nothing is raised if it is already hidden. Any
    ''' exception from the setter or its listeners is caught and dropped.
    ''' </summary>
    Private Sub AutoHideSettings()
        Try
            If IsVisible Then
                IsVisible = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OnDeviceTriggerSourceChanged()
        _triggerSources.Toggle(_device.TriggerSource)
        UpdateDeviationFromStandard()
    End Sub

    ''' <summary>
    ''' Recomputes the flag from scratch. It starts False and becomes True if the trigger source,
    ''' trigger level, wave mode or pre-pulse mode is non-standard; end-of-exposure delay and
    ''' dynamic stop trigger are not checked. Example: level High with everything else standard
    ''' gives True, so IsStandardSettings reads False. Both names are raised even when the value is
    ''' unchanged.
    ''' </summary>
    Private Sub UpdateDeviationFromStandard()
        _deviatesFromStandardSetting = False

        If Not (IsStandardTriggerSource()) Then
            _deviatesFromStandardSetting = True
        End If

        If Not (IsStandardTriggerLevel()) Then
            _deviatesFromStandardSetting = True
        End If

        If Not (IsStandardWaveMode()) Then
            _deviatesFromStandardSetting = True
        End If

        If _device.IsPrePulseModeEnabled Then
            _deviatesFromStandardSetting = True
        End If

        RaisePropertyChanged(DeviatesFromStandardSettingPN)
        RaisePropertyChanged(IsStandardSettingsPN)
    End Sub

    ''' <summary>
    ''' With zero or one listed source, any active source counts as standard. With two or more, only
    ''' the first listed source does. Example: the list {IonChamber, MultiSensor} with MultiSensor
    ''' active makes this return False.
    ''' </summary>
    Private Function IsStandardTriggerSource()
        If _device.TriggerSources.Count = 0 Then
            Return True   'count==0 sonst nicht Konform    
        ElseIf _device.TriggerSources.Count = 1 Then
            Return True
        Else
            Return _device.TriggerSource = _device.TriggerSources(0)
        End If
    End Function

    Private Function IsStandardTriggerLevel() As Boolean
        Return _device.TriggerLevel = TriggerLevel.Standard
    End Function

    ''' <summary>
    ''' When wave mode is not available it never counts as a deviation, whatever the device's
    ''' enabled flag says.
    ''' </summary>
    Private Function IsStandardWaveMode() As Boolean
        If _isWaveModeAvailable Then
            Return Not (_device.IsIonChamberWaveModeEnabled)
        Else
            Return True
        End If
    End Function
#End Region

#Region "TriggerLevel"

    ''' <summary>
    ''' Same rebuild-then-toggle order as InitTrigSources. The level list is read only here; no
    ''' device notification handled in this class rebuilds it.
    ''' </summary>
    Private Sub InitTrigLevels()
        InvokeUpdateTrigLevels()
        OnDeviceTriggerLevelChanged()
    End Sub

    Private Sub InvokeUpdateTrigLevels()
        DispatcherHelper.DispatchInvokeIfNecessary(
            Sub()
                UpdateTrigLevels(_device.TriggerLevels)
            End Sub)
    End Sub

    ''' <summary>
    ''' Clears and refills the group. Callers pass either the device's list or, at design time,
    ''' every enum value.
    ''' </summary>
    Private Sub UpdateTrigLevels(levels As IEnumerable(Of TriggerLevel))
        _triggerLevels.Clear()
        For Each level As TriggerLevel In levels
            AddTriggerLevelButton(level)
        Next
    End Sub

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
        Dim item As New ToggleButtonUICommand
        item.IsVisible = True
        item.IsChecked = False
        item.Label = My.Resources.ViewModelResources.TriggerLevelFreeRunLabel
        item.Tooltip = My.Resources.ViewModelResources.TriggerLevelFreeRunTooltip

        item.Command = New RelayCommand(
            Sub()
                OnSetTriggerLevel(TriggerLevel.FreeRun)
            End Sub,
            Function()
                Return ConnectionOpenAndCanTrigger.Invoke
            End Function)
        _triggerLevels.Add(TriggerLevel.FreeRun, item)
    End Sub

    ''' <summary>
    ''' Unlike the source setter, this toggles the button before writing the device, so the view
    ''' changes before the device reports back. Choosing Low first sends a warning toast that needs
    ''' user confirmation, and only then writes the level.
    ''' </summary>
    Private Sub OnSetTriggerLevel(triggerLevel As TriggerLevel)
        _triggerLevels.Toggle(triggerLevel)
        If triggerLevel = TriggerLevel.Low Then
            ShowGroundingForLowTriggerHintDialog()
        End If
        _device.TriggerLevel = triggerLevel
        SetShortAutoHide()
    End Sub

    ''' <summary>
    ''' Sends the toast on the default MvvmLight messenger, so whichever recipient registered for
    ''' ShowToastMessage displays it. It uses no instance state.
    ''' </summary>
    Private Shared Sub ShowGroundingForLowTriggerHintDialog()
        Dim toast As New ToastWarning(
                My.Resources.ViewModelResources.TriggerLevelLowDialogBody,
                ToastClosingMode.WithUserConfirmation())
        Dim message As New ShowToastMessage With {.Toast = toast}
        GalaSoft.MvvmLight.Messaging.Messenger.Default.Send(message)
    End Sub

    Private Shared Sub RequestCloseDeviceConnection()
        Dim message As New RequestCloseConnectionMessage
        GalaSoft.MvvmLight.Messaging.Messenger.Default.Send(message)
    End Sub


    Private Sub AddLowLevelButton()
        Dim item As New ToggleButtonUICommand
        item.IsVisible = True
        item.IsChecked = False
        item.Label = My.Resources.ViewModelResources.TriggerLevelLowLabel
        item.Tooltip = My.Resources.ViewModelResources.TriggerLevelLowTooltip

        item.Command = New RelayCommand(
            Sub()
                OnSetTriggerLevel(TriggerLevel.Low)
            End Sub,
            Function()
                Return ConnectionOpenAndCanTrigger.Invoke
            End Function)
        _triggerLevels.Add(TriggerLevel.Low, item)
    End Sub

    Private Sub AddStandardLevelButton()
        Dim item As New ToggleButtonUICommand
        item.IsVisible = True
        item.IsChecked = False
        item.Label = My.Resources.ViewModelResources.TriggerLevelStandardLabel
        item.Tooltip = My.Resources.ViewModelResources.TriggerLevelStandardTooltip

        item.Command = New RelayCommand(
            Sub()
                OnSetTriggerLevel(TriggerLevel.Standard)
            End Sub,
            Function()
                Return ConnectionOpenAndCanTrigger.Invoke
            End Function)
        _triggerLevels.Add(TriggerLevel.Standard, item)
    End Sub

    Private Sub AddHighLevelButton()
        Dim item As New ToggleButtonUICommand
        item.IsVisible = True
        item.IsChecked = False
        item.Label = My.Resources.ViewModelResources.TriggerLevelHighLabel
        item.Tooltip = My.Resources.ViewModelResources.TriggerLevelHighTooltip

        item.Command = New RelayCommand(
            Sub()
                OnSetTriggerLevel(TriggerLevel.High)
            End Sub,
            Function()
                Return ConnectionOpenAndCanTrigger.Invoke
            End Function)
        _triggerLevels.Add(TriggerLevel.High, item)
    End Sub

    ''' <summary>
    ''' Reached from InitTrigLevels and from the device's TriggerLevel notification. The deviation
    ''' flag is recomputed because the level is one of the settings it checks.
    ''' </summary>
    Private Sub OnDeviceTriggerLevelChanged()
        _triggerLevels.Toggle(_device.TriggerLevel)
        UpdateDeviationFromStandard()
    End Sub

#End Region

#Region "DynamicStopTrigger"

    ''' <summary>
    ''' Both buttons are added once and the device's current value is toggled. Availability is then
    ''' read from the device.
    ''' </summary>
    Private Sub InitDynamicStopTrigger()
        AddDynamicStopTriggerEnabled()
        AddDynamicStopTriggerDisabled()
        _dynamicStopTrigger.Toggle(_device.IsDynamicStopTriggerEnabled)

        OnIsDynamicStopTriggerSettingAvailableChanged()
    End Sub

    Private Sub AddDynamicStopTriggerEnabled()
        Dim item As New ToggleButtonUICommand
        item.IsVisible = True
        item.IsChecked = False
        item.Label = My.Resources.ViewModelResources.DynamicStopTriggerEnabledLabel
        item.Tooltip = My.Resources.ViewModelResources.DynamicStopTriggerEnabledLabel

        item.Command = New RelayCommand(
            Sub()
                OnSetDynamicStopTrigger(True)
            End Sub,
            Function()
                Return ConnectionOpenAndCanTrigger.Invoke
            End Function)
        _dynamicStopTrigger.Add(True, item)
    End Sub

    Private Sub AddDynamicStopTriggerDisabled()
        Dim item As New ToggleButtonUICommand
        item.IsVisible = True
        item.IsChecked = False
        item.Label = My.Resources.ViewModelResources.DynamicStopTriggerDisabledLabel
        item.Tooltip = My.Resources.ViewModelResources.DynamicStopTriggerDisabledLabel

        item.Command = New RelayCommand(
            Sub()
                OnSetDynamicStopTrigger(False)
            End Sub,
            Function()
                Return ConnectionOpenAndCanTrigger.Invoke
            End Function)
        _dynamicStopTrigger.Add(False, item)
    End Sub

    ''' <summary>
    ''' Toggles locally before writing the device, like the level setter. Dynamic stop trigger is
    ''' not part of the deviation check, so nothing is recomputed.
    ''' </summary>
    Private Sub OnSetDynamicStopTrigger(isEnabled As Boolean)
        _dynamicStopTrigger.Toggle(isEnabled)
        _device.IsDynamicStopTriggerEnabled = isEnabled
        SetShortAutoHide()
    End Sub

    Private Sub OnDeviceDynamicStopTriggerChanged()
        _dynamicStopTrigger.Toggle(_device.IsDynamicStopTriggerEnabled)
    End Sub

#End Region

#Region "Wave Mode"

    ''' <summary>
    ''' Availability is read before the current value so that IsStandardWaveMode, reached through
    ''' OnDeviceWaveModeChanged, sees the device's actual support.
    ''' </summary>
    Private Sub InitWaveModes()
        AddWaveModeEnabledButton()
        AddWaveModeDisabledButton()

        OnDeviceWaveModeAvailabilityChanged()
        OnDeviceWaveModeChanged()

    End Sub

    Private Sub AddWaveModeEnabledButton()
        Dim item As New ToggleButtonUICommand
        item.IsVisible = True
        item.IsChecked = False
        item.Label = My.Resources.ViewModelResources.WaveModeEnabledLabel
        item.Tooltip = My.Resources.ViewModelResources.WaveModeEnabledTooltip
        item.Command = New RelayCommand(
            Sub()
                OnSetWaveMode(True)
            End Sub,
            Function()
                Return ConnectionOpenAndCanTrigger.Invoke
            End Function)
        _waveModes.Add(True, item)
    End Sub

    Private Sub AddWaveModeDisabledButton()
        Dim item As New ToggleButtonUICommand
        item.IsVisible = True
        item.IsChecked = False
        item.Label = My.Resources.ViewModelResources.WaveModeDisabledLabel
        item.Tooltip = My.Resources.ViewModelResources.WaveModeDisabledTooltip
        item.Command = New RelayCommand(
            Sub()
                OnSetWaveMode(False)
            End Sub,
            Function()
                Return ConnectionOpenAndCanTrigger.Invoke
            End Function)

        _waveModes.Add(False, item)
    End Sub

    ''' <summary>
    ''' The steps run in this order: local toggle, device write, hide timer, then the grounding
    ''' warning when enabling. Disabling shows no toast. The deviation flag is not recomputed here;
    ''' it is updated when the device raises IsIonChamberWaveModeEnabled.
    ''' </summary>
    Private Sub OnSetWaveMode(enabled As Boolean)
        _waveModes.Toggle(enabled)
        _device.IsIonChamberWaveModeEnabled = enabled
        SetShortAutoHide()
        If enabled Then
            ShowGroundingForWaveModeDialog()
        End If

    End Sub

    ''' <summary>
    ''' Buttons are added once and then toggled to the device's value.
    ''' </summary>
    Private Sub InitPrePulseMode()
        AddPrePulseModeEnabledButton()
        AddPrePulseModeDisabledButton()

        _prePulse.Toggle(_device.IsPrePulseModeEnabled)
    End Sub

    Private Sub AddPrePulseModeEnabledButton()
        Dim item As New ToggleButtonUICommand
        item.IsVisible = True
        item.IsChecked = False
        item.Label = My.Resources.ViewModelResources.PrePulseModeEnabledLabel
        item.Tooltip = My.Resources.ViewModelResources.PrePulseModeEnabledTooltip
        item.Command = New RelayCommand(
            Sub()
                OnSetPrePulseMode(True)
            End Sub,
            Function()
                Return ConnectionOpenAndCanTrigger.Invoke
            End Function)
        _prePulse.Add(True, item)
    End Sub

    Private Sub AddPrePulseModeDisabledButton()
        Dim item As New ToggleButtonUICommand
        item.IsVisible = True
        item.IsChecked = False
        item.Label = My.Resources.ViewModelResources.PrePulseModeDisabledLabel
        item.Tooltip = My.Resources.ViewModelResources.PrePulseModeDisabledTooltip
        item.Command = New RelayCommand(
            Sub()
                OnSetPrePulseMode(False)
            End Sub,
            Function()
                Return ConnectionOpenAndCanTrigger.Invoke
            End Function)
        _prePulse.Add(False, item)
    End Sub

    ''' <summary>
    ''' Unlike the wave mode setter, this recomputes the deviation flag straight after the device
    ''' write, and it starts no auto-hide. Enabling shows a warning that closes by itself, while the
    ''' wave mode and low-level warnings wait for confirmation.
    ''' </summary>
    Private Sub OnSetPrePulseMode(enabled As Boolean)
        _prePulse.Toggle(enabled)
        _device.IsPrePulseModeEnabled = enabled
        UpdateDeviationFromStandard()
        If enabled Then
            ShowPrePulseModeWarning()
        End If

    End Sub

    ''' <summary>
    ''' Uses AutoHide closing, so the user does not have to confirm this warning.
    ''' </summary>
    Private Shared Sub ShowPrePulseModeWarning()
        Dim toast As New ToastWarning(
                My.Resources.ViewModelResources.PrePulseModeOnDialogBody,
                ToastClosingMode.AutoHide())

        Dim message As New ShowToastMessage With {.Toast = toast}
        GalaSoft.MvvmLight.Messaging.Messenger.Default.Send(message)
    End Sub

    Private Sub OnDevicePrePulseModeChanged()
        _prePulse.Toggle(_device.IsPrePulseModeEnabled)
        UpdateDeviationFromStandard()
    End Sub

    Private Sub OnDevicePrePulseModeAvailabilityChanged()
        IsPrePulseModeAvailable = _device.IsPrePulseModeAvailable
    End Sub


    ''' <summary>
    ''' Joins title and body with a line break into one toast text that waits for user confirmation.
    ''' </summary>
    Private Shared Sub ShowGroundingForWaveModeDialog()
        Dim toast As New ToastWarning(
                My.Resources.ViewModelResources.WaveModeOnDialogTitle & vbNewLine & My.Resources.ViewModelResources.WaveModeOnDialogBody,
                ToastClosingMode.WithUserConfirmation())

        Dim message As New ShowToastMessage With {.Toast = toast}
        GalaSoft.MvvmLight.Messaging.Messenger.Default.Send(message)
    End Sub

    Private Sub OnDeviceWaveModeChanged()
        _waveModes.Toggle(_device.IsIonChamberWaveModeEnabled)
        UpdateDeviationFromStandard()
    End Sub

    ''' <summary>
    ''' Does not recompute the deviation flag. The new availability takes effect the next time
    ''' UpdateDeviationFromStandard runs.
    ''' </summary>
    Private Sub OnDeviceWaveModeAvailabilityChanged()
        IsWaveModeAvailable = _device.IsIonChamberWaveModeSupported
    End Sub


#End Region

#Region "End of Exposure Delay"

    ''' <summary>
    ''' Rebuilds the group, toggles the current delay, then reads availability. The delay list
    ''' itself is read only here.
    ''' </summary>
    Private Sub InitEndOfExposureDelays()
        InvokeUpdateEndOfExposureDelays()
        OnDeviceEndOfExposureDelayChanged()
        OnDeviceEndOfExposureDelayAvailabilityChanged()
    End Sub

    Private Sub InvokeUpdateEndOfExposureDelays()
        DispatcherHelper.DispatchInvokeIfNecessary(
            Sub()
                UpdateDelays(_device.EndOfExposureDelays)
            End Sub)
    End Sub

    Private Sub OnDeviceEndOfExposureDelayChanged()
        _endOfExposureDelays.Toggle(_device.EndOfExposureDelay)
    End Sub

    ''' <summary>
    ''' Clears and refills the group from the given values; values with no case in
    ''' AddEndOfExposureDelayButton are skipped.
    ''' </summary>
    Private Sub UpdateDelays(levels As IEnumerable(Of EndOfExposureDelay))
        _endOfExposureDelays.Clear()
        For Each level As EndOfExposureDelay In levels
            AddEndOfExposureDelayButton(level)
        Next
    End Sub

    Private Sub AddEndOfExposureDelayButton(item As EndOfExposureDelay)
        Select Case item
            Case EndOfExposureDelay.Delay1
                AddEndOfExposureDelayButtonOne()
            Case EndOfExposureDelay.Delay3
                AddEndOfExposureDelayButtonThree()
            Case EndOfExposureDelay.Delay5
                AddEndOfExposureDelayButtonFive()
            Case EndOfExposureDelay.Delay8
                AddEndOfExposureDelayButtonEight()
        End Select
    End Sub


    Private Sub AddEndOfExposureDelayButtonOne()
        Dim item As New ToggleButtonUICommand
        item.IsVisible = True
        item.IsChecked = False
        item.Label = My.Resources.ViewModelResources.EndOfExposureDelayOneLabel
        item.Tooltip = My.Resources.ViewModelResources.EndOfExposureDelayOneTooltip
        item.Command = New RelayCommand(
            Sub()
                OnSetEndOfExposureDelay(EndOfExposureDelay.Delay1)
            End Sub,
            Function()
                Return ConnectionOpenAndCanTrigger.Invoke
            End Function)
        _endOfExposureDelays.Add(EndOfExposureDelay.Delay1, item)
    End Sub

    ''' <summary>
    ''' Like the trigger source setter, this does not toggle the group; the device's
    ''' EndOfExposureDelay notification does.
    ''' </summary>
    Private Sub OnSetEndOfExposureDelay(
                    endOfExposureDelay As EndOfExposureDelay)
        _device.EndOfExposureDelay = endOfExposureDelay
        'this setting is not deviating from standard, so no call
        'of UpdateDeviationFromStandard() necessary
        SetShortAutoHide()
    End Sub

    Private Sub AddEndOfExposureDelayButtonThree()
        Dim item As New ToggleButtonUICommand
        item.IsVisible = True
        item.IsChecked = False
        item.Label = My.Resources.ViewModelResources.EndOfExposureDelayThreeLabel
        item.Tooltip = My.Resources.ViewModelResources.EndOfExposureDelayThreeTooltip
        item.Command = New RelayCommand(
            Sub()
                OnSetEndOfExposureDelay(EndOfExposureDelay.Delay3)
            End Sub,
            Function()
                Return ConnectionOpenAndCanTrigger.Invoke
            End Function)
        _endOfExposureDelays.Add(EndOfExposureDelay.Delay3, item)
    End Sub

    Private Sub AddEndOfExposureDelayButtonFive()
        Dim item As New ToggleButtonUICommand
        item.IsVisible = True
        item.IsChecked = False
        item.Label = My.Resources.ViewModelResources.EndOfExposureDelayFiveLabel
        item.Tooltip = My.Resources.ViewModelResources.EndOfExposureDelayFiveTooltip
        item.Command = New RelayCommand(
            Sub()
                OnSetEndOfExposureDelay(EndOfExposureDelay.Delay5)
            End Sub,
            Function()
                Return ConnectionOpenAndCanTrigger.Invoke
            End Function)

        _endOfExposureDelays.Add(EndOfExposureDelay.Delay5, item)
    End Sub


    Private Sub AddEndOfExposureDelayButtonEight()
        Dim item As New ToggleButtonUICommand
        item.IsVisible = True
        item.IsChecked = False
        item.Label = My.Resources.ViewModelResources.EndOfExposureDelayEightLabel
        item.Tooltip = My.Resources.ViewModelResources.EndOfExposureDelayEightTooltip
        item.Command = New RelayCommand(
            Sub()
                OnSetEndOfExposureDelay(EndOfExposureDelay.Delay8)
            End Sub,
            Function()
                Return ConnectionOpenAndCanTrigger.Invoke
            End Function)

        _endOfExposureDelays.Add(EndOfExposureDelay.Delay8, item)
    End Sub

#End Region

#Region "Visibility"

    ''' <summary>
    ''' Built without a CanExecute function, so the panel can be toggled even while offline.
    ''' </summary>
    Private Sub InitCommands()
        _toggleVisibilityCommand = New RelayCommand(AddressOf OnToggleVisibility)
    End Sub

    ''' <summary>
    ''' Opening the panel schedules the long hide; closing it schedules nothing.
    ''' </summary>
    Private Sub OnToggleVisibility()
        IsVisible = Not (IsVisible)
        If (IsVisible) Then
            SetLongAutoHide()
        End If
    End Sub

    Private Sub SetLongAutoHide()
        _settingsAutoHide.SetTask(AddressOf AutoHideSettings, 6)
    End Sub
#End Region

    ''' <summary>
    ''' Uses only the event arguments and no instance state.
    ''' </summary>
    Private Shared Sub DeviceTriggerSourceWasReset(
                        sender As Object,
                        e As TriggerSourceEventArgs) _
                        Handles _device.TriggerSourceWasReset
        DispatcherHelper.DispatchAsyncIfNecessary(
            Sub()
                OnTriggerSourceWasResetTo(e.TriggerSource)
            End Sub)
    End Sub

    Private Shared Sub OnTriggerSourceWasResetTo(triggerSource As TriggerSource)

        Dim text As String = String.Empty
        ' Only MultiSensor and DoseDiode have a message text here.
        Select Case triggerSource
            Case TriggerSource.MultiSensor
                text = My.Resources.ViewModelResources.DeviceMessageTriggerWasResetToAgms
            Case TriggerSource.DoseDiode
                text = My.Resources.ViewModelResources.DeviceMessageTriggerWasResetToDd
        End Select
        ShowDeviceMessage(text)
    End Sub

    ''' <summary>
    ''' Shows an info toast that closes by itself; both reset notices use it.
    ''' </summary>
    Private Shared Sub ShowDeviceMessage(text As String)
        Dim toast As New ToastInfo(
                        text,
                        ToastClosingMode.AutoHide())
        Dim message As New ShowToastMessage With {.Toast = toast}
        GalaSoft.MvvmLight.Messaging.Messenger.Default.Send(message)
    End Sub

    Private Shared Sub DeviceWaveModeWasReset(
                            sender As Object,
                            e As WaveModeEventArgs) _
                            Handles _device.WaveModeWasReset
        DispatcherHelper.DispatchAsyncIfNecessary(
            Sub()
                OnWaveModeWasReset(e.IsWaveModeEnabled)
            End Sub)
    End Sub

    ''' <summary>
    ''' Only a reset that leaves wave mode enabled produces a message; a reset to disabled shows
    ''' nothing.
    ''' </summary>
    Private Shared Sub OnWaveModeWasReset(isWaveModeEnabled As Boolean)
        Dim text As String = String.Empty
        If isWaveModeEnabled Then
            text = My.Resources.ViewModelResources.DeviceMessageWaveModeWasActivated
        End If
        If Not String.IsNullOrEmpty(text) Then ShowDeviceMessage(text)
    End Sub

    ''' <summary>
    ''' Goes through the property setter, so IsEndOfExposureDelayAvailable is raised.
    ''' </summary>
    Private Sub OnDeviceEndOfExposureDelayAvailabilityChanged()
        IsEndOfExposureDelayAvailable =
            _device.IsEndOfExposureDelaySupported
    End Sub

    ''' <summary>
    ''' Writes the field and raises the name itself rather than using the public setter; the
    ''' notification is the same.
    ''' </summary>
    Private Sub OnDeviceIsTriggerLevelEnabledChanged()
        _isTriggerLevelEnabled =
            _device.IsTriggerLevelEnabled
        RaisePropertyChanged(IsTriggerLevelEnabledPN)
    End Sub

    ''' <summary>
    ''' Goes through the private setter, so the view is told when the dynamic stop trigger group
    ''' becomes available or unavailable.
    ''' </summary>
    Private Sub OnIsDynamicStopTriggerSettingAvailableChanged()
        IsDynamicStopTriggerSettingAvailable =
            _device.IsDynamicStopTriggerSettingAvailable
    End Sub
#End Region

End Class
