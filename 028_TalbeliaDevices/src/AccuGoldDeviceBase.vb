' Declares an abstract device that ties a measurement device to several capability interfaces,
' leaving nearly every capability value to subclasses and supplying only the shared event
' plumbing. Subclasses implement the abstract members and call the protected raisers when their
' state changes. They call OnPropertyChanged with one of the name constants, and
' RaiseTriggerSourceWasReset or RaiseWaveModeWasReset when a setting is reset. Construction always
' passes device information up to MeasurementDevice.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports Obdedex.MeasurementFramework.Device
Imports Talbelia.Devices.AccuGold.Definitions

Public MustInherit Class AccuGoldDeviceBase
    Inherits MeasurementDevice
    Implements ICanStabilize
    Implements INotifyPropertyChanged
    Implements ICanChangeTheTrigger
    Implements ICanChangeTheTriggerLevel
    Implements ICanActivateWaveMode
    Implements ICanActivatePrePulseMode
    Implements ICanChangeEndOfExposureDelay
    Implements IHaveACalibratableMultisensor
    Implements IReadTheAgdmSerial
    ''' <summary>
    ''' Each constant's string equals the name of a property declared below, so listeners that match
    ''' on property names recognise it when it is passed to OnPropertyChanged. Keep a string in step
    ''' if its property is renamed. Not every property has a constant: IsClampConnected,
    ''' DigitizerType and several others have none.
    ''' </summary>
    Public Const MultiSensorCalibrationsPN As String = "MultiSensorCalibrations"
    Public Const SelectedMultiSensorCalibrationPN As String = "SelectedMultiSensorCalibration"
    Public Const CanChangeMultiSensorCalibrationPN As String = "CanChangeMultiSensorCalibration"
    Public Const TriggerSourcePN As String = "TriggerSource"
    Public Const TriggerSourcesPN As String = "TriggerSources"
    Public Const CanChangeTriggerSettingsPN As String = "CanChangeTriggerSettings"
    Public Const TriggerLevelsPN As String = "TriggerLevels"
    Public Const IsTriggerLevelEnabledPN As String = "IsTriggerLevelEnabled"
    Public Const TriggerLevelPN As String = "TriggerLevel"
    Public Const IsIonChamberWaveModeEnabledPN As String = "IsIonChamberWaveModeEnabled"
    Public Const IsIonChamberConnectedPN As String = "IsIonChamberConnected"
    Public Const IsIonChamberWaveModeSupportedPN As String = "IsIonChamberWaveModeSupported"
    Public Const IsPrePulseModeEnabledPN As String = "IsPrePulseModeEnabled"
    Public Const IsPrePulseModeAvailablePN As String = "IsPrePulseModeAvailable"
    Public Const EndOfExposureDelaysPN As String = "EndOfExposureDelays"
    Public Const EndOfExposureDelayPN As String = "EndOfExposureDelay"
    Public Const IsEndOfExposureDelaySupportedPN As String = "IsEndOfExposureDelaySupported"
    Public Const StabilizationCountDownSecondsPN As String = "StabilizationCountDownSeconds"
    Public Const IsDynamicStopTriggerEnabledPN As String = "IsDynamicStopTriggerEnabled"
    Public Const IsDynamicStopTriggerSettingAvailablePN As String = "IsDynamicStopTriggerSettingAvailable"

    ''' <summary>
    ''' These members are mapped onto the interface members through Implements, so a caller holding
    ''' only IHaveACalibratableMultisensor reaches the subclass override.
    ''' </summary>
    Public MustOverride ReadOnly Property MultiSensorCalibrations As IEnumerable(Of MultisensorCalibrationAndCorrection) Implements IHaveACalibratableMultisensor.MultiSensorCalibrations
    Public MustOverride Property SelectedMultiSensorCalibration As MultisensorCalibrationAndCorrection Implements IHaveACalibratableMultisensor.SelectedMultiSensorCalibration
    Public MustOverride ReadOnly Property CanChangeMultiSensorCalibration As Boolean Implements IHaveACalibratableMultisensor.CanChangeMultiSensorCalibration
    Public MustOverride Property LicenseStore As IStoreLicenses Implements IHaveACalibratableMultisensor.LicenseStore

    ''' <summary>
    ''' TriggerSources and TriggerLevels are ObservableCollections, so list bindings see items added
    ''' or removed without a PropertyChanged. Swapping in a new collection instance would still need
    ''' one.
    ''' </summary>
    Public MustOverride Property TriggerSource As TriggerSource Implements ICanChangeTheTrigger.TriggerSource
    Public MustOverride ReadOnly Property TriggerSources As ObservableCollection(Of TriggerSource) Implements ICanChangeTheTrigger.TriggerSources
    Public MustOverride ReadOnly Property CanChangeTriggerSettings As Boolean Implements ICanChangeTheTrigger.CanChangeTriggerSettings
    Public MustOverride Property TriggerLevel As TriggerLevel Implements ICanChangeTheTriggerLevel.TriggerLevel
    Public MustOverride ReadOnly Property IsTriggerLevelEnabled As Boolean Implements ICanChangeTheTriggerLevel.IsTriggerLevelEnabled
    Public MustOverride ReadOnly Property TriggerLevels As ObservableCollection(Of TriggerLevel) Implements ICanChangeTheTriggerLevel.TriggerLevels
    Public MustOverride Property IsIonChamberWaveModeEnabled As Boolean Implements ICanActivateWaveMode.IsIonChamberWaveModeEnabled
    Public MustOverride ReadOnly Property IsIonChamberWaveModeSupported As Boolean Implements ICanActivateWaveMode.IsIonChamberWaveModeSupported
    Public MustOverride ReadOnly Property IsPrePulseModeAvailable As Boolean Implements ICanActivatePrePulseMode.IsPrePulseModeAvailable
    Public MustOverride Property IsPrePulseModeEnabled As Boolean Implements ICanActivatePrePulseMode.IsPrePulseModeEnabled
    Public MustOverride ReadOnly Property EndOfExposureDelays As ObservableCollection(Of EndOfExposureDelay) Implements ICanChangeEndOfExposureDelay.EndOfExposureDelays
    Public MustOverride Property EndOfExposureDelay As EndOfExposureDelay Implements ICanChangeEndOfExposureDelay.EndOfExposureDelay
    Public MustOverride ReadOnly Property IsEndOfExposureDelaySupported As Boolean Implements ICanChangeEndOfExposureDelay.IsEndOfExposureDelaySupported
    ''' <summary>
    ''' StabilizationCountDownSeconds and CancelStabilization are the whole ICanStabilize surface
    ''' here, and both are left entirely to the subclass.
    ''' </summary>
    Public MustOverride ReadOnly Property StabilizationCountDownSeconds As Integer Implements ICanStabilize.StabilizationCountDownSeconds
    Public MustOverride Sub CancelStabilization() Implements ICanStabilize.CancelStabilization
    ''' <summary>
    ''' These connection flags belong to no interface in this class, so they are reachable only
    ''' through an AccuGoldDeviceBase reference. IsIonChamberConnected is the only one with a name
    ''' constant.
    ''' </summary>
    Public MustOverride ReadOnly Property IsIonChamberConnected As Boolean
    Public MustOverride ReadOnly Property IsClampConnected As Boolean
    Public MustOverride ReadOnly Property IsDoseDiodeConnected As Boolean
    Public MustOverride ReadOnly Property IsMultiConnected As Boolean
    Public MustOverride ReadOnly Property IsLightmeterConnected As Boolean
    Public MustOverride ReadOnly Property MonitoringItems As Obdedex.MeasurementFramework.Measurement.SingleMeasurement
    ''' <summary>
    ''' Sensor information is keyed by Sensor, so each sensor maps to at most one SensorInfo entry.
    ''' </summary>
    Public MustOverride ReadOnly Property ConnectedSensorInfo As IDictionary(Of Sensor, SensorInfo)

    Public MustOverride ReadOnly Property DigitizerType As Type
    ''' <summary>
    ''' Dynamic stop trigger members implement no interface here but do have name constants for
    ''' change notification.
    ''' </summary>
    Public MustOverride Property IsDynamicStopTriggerEnabled As Boolean
    Public MustOverride ReadOnly Property IsDynamicStopTriggerSettingAvailable As Boolean

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Sends Me as the sender and forwards the given name unchecked. RaiseEvent does nothing when
    ''' no handler is attached, so calling this before anyone subscribes is harmless.
    ''' </summary>
    Protected Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' A subclass reports a reset trigger source through this event, separately from
    ''' PropertyChanged. The event args carry whatever TriggerSource the subclass passes to
    ''' RaiseTriggerSourceWasReset.
    ''' </summary>
    Public Event TriggerSourceWasReset As EventHandler(Of TriggerSourceEventArgs) Implements ICanChangeTheTrigger.TriggerSourceWasReset
    Protected Sub RaiseTriggerSourceWasReset(trigSource As TriggerSource)
        RaiseEvent TriggerSourceWasReset(Me, New TriggerSourceEventArgs(trigSource))
    End Sub
    ''' <summary>
    ''' This follows the same pattern as TriggerSourceWasReset, but the args carry the wave-mode
    ''' Boolean the subclass supplies.
    ''' </summary>
    Public Event WaveModeWasReset As EventHandler(Of WaveModeEventArgs) Implements ICanActivateWaveMode.WaveModeWasReset
    Protected Sub RaiseWaveModeWasReset(isWaveModeEnabled As Boolean)
        RaiseEvent WaveModeWasReset(Me, New WaveModeEventArgs(isWaveModeEnabled))
    End Sub

    ''' <summary>
    ''' The parameterless constructor gives the base a DeviceInfo built from the string "-", because
    ''' MeasurementDevice is constructed with device information in both overloads here.
    ''' </summary>
    Protected Sub New()
        MyBase.New(New DeviceInfo("-"))
    End Sub
    ''' <summary>
    ''' This overload hands the caller's concrete device information to MeasurementDevice unchanged.
    ''' </summary>
    Protected Sub New(deviceInformation As DeviceConcreteInformation)
        MyBase.New(deviceInformation)
    End Sub

    ''' <summary>
    ''' How the serial string is read, and what it holds, is left entirely to the subclass.
    ''' </summary>
    Public MustOverride Function ReadAgdmSerial() As String Implements IReadTheAgdmSerial.ReadAgdmSerial
End Class
