' Connects the Yukon settings interfaces to the messenger. Each RequestSetSettingsMessage is
' converted into one YukonDataDictionary and written to the device, and a
' RequestGetSettingsMessage triggers a read. When the reporter raises SettingsChanged, the
' settings, calibrations and device infos it carries are converted and broadcast as separate
' messages, and the device serial is stored in the application settings. The converter is shared
' state: set requests use whichever converter the most recent SettingsChanged built.
Imports System.Runtime.CompilerServices
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Yukon.YukonClient.Contracts.Exceptions
Imports Talbelia.Devices.AccuGold.Definitions

Namespace YukonAdapters
Public Class YukonSettingsAdapter : Implements IDisposable

    Private Shared ReadOnly Log As Logger = New Logger(GetType(YukonSettingsAdapter).FullName)
    Private ReadOnly _settingsReporter As IReportYukonSettings
    Private ReadOnly _settingsSetter As ICanSetYukonSettings
    Private ReadOnly _settingsGetter As ICanGetYukonSettings
    Private _isDisposed As Boolean
    Private ReadOnly _applicationSettings As SettingsWrapper
    ''' <summary>
    ''' Starts as a default converter and is replaced in PopulateSettings on every SettingsChanged,
    ''' which is why it is not ReadOnly.
    ''' </summary>
    Private _yukonSettingsConverter As YukonSettingsConverter

    Public Sub New(settingsReporter As IReportYukonSettings, settingsSetter As ICanSetYukonSettings, settingsGetter As ICanGetYukonSettings, applicationSettings As SettingsWrapper)
        _settingsReporter = settingsReporter
        _settingsSetter = settingsSetter
        _settingsGetter = settingsGetter
        _applicationSettings = applicationSettings

        _yukonSettingsConverter = New YukonSettingsConverter()

        Messenger.Default.Register(Of RequestSetSettingsMessage)(Me, AddressOf OnRequestSetSettingsMessage)
        Messenger.Default.Register(Of RequestGetSettingsMessage)(Me, AddressOf OnRequestGetSettingsMessage)
        AddHandler _settingsReporter.SettingsChanged, AddressOf OnSettingsChanged
    End Sub

    Private Sub OnRequestSetSettingsMessage(msg As RequestSetSettingsMessage)
        Log.Log(LogLevel.None, "Enter")

        ' All requested settings go into one dictionary so the device receives a single
        ' SetSettings call; each setting may expand to several key/value pairs.
        Dim settingsDictionary As New YukonDataDictionary
        For Each setting In msg.Settings
            Dim convertedSettings As List(Of KeyValuePair(Of String, Object)) = _yukonSettingsConverter.Convert(setting.Item1, setting.Item2).ToList()
            convertedSettings.ForEach(Sub(x) settingsDictionary.Add(x.Key, x.Value))
        Next

        ' If no setting converts to any key, no command is sent at all.
        If settingsDictionary.Any() Then
            Try
                _settingsSetter.SetSettings(settingsDictionary)
            Catch ex As CommandNotAllowedException
                Log.Error("SetSettings failed", ex)
            End Try
        End If
    End Sub

    Private Sub OnRequestGetSettingsMessage(msg As RequestGetSettingsMessage)
        Log.Log(LogLevel.None, "Enter")
        Try
            _settingsGetter.GetSettings()
        Catch ex As CommandNotAllowedException
            Log.Error("GetSettings failed", ex)
        End Try
    End Sub

    Private Sub OnSettingsChanged(sender As Object, e As YukonSettingsChangedEventArgs)
        Log.Log(LogLevel.None, "Enter")

        ' PopulateSettings must run first because it rebuilds the converter from the new
        ' descriptors; the calibration and device-info steps do not use that converter.
        PopulateSettings(e.Settings, e.Descriptors)
        PopulateCalibrations(e.Settings, e.Descriptors)
        PopulateDeviceInfos(e.Descriptors)
    End Sub

    Private Sub PopulateSettings(settings As YukonDataDictionary, descriptors As YukonDataDictionary)
        _yukonSettingsConverter = YukonSettingsConverterFactory.Create(descriptors)
        Dim yukonSettings As List(Of YukonSetting) = _yukonSettingsConverter.Convert(settings, descriptors)
        Messenger.Default.Send(Of Messages.YukonSettingsChangedMessage)(New Messages.YukonSettingsChangedMessage(yukonSettings))
    End Sub

    Private Shared Sub PopulateCalibrations(settings As YukonDataDictionary, descriptors As YukonDataDictionary)
        Dim calibrations = YukonCalibrationsConverter.Convert(descriptors)
        Dim selectedCalibration = YukonCalibrationsConverter.FilterForSelectedCalibrationAndConvert(settings, calibrations)
        ' The calibrations message is sent only when the descriptors yield at least one
        ' calibration; otherwise listeners receive nothing for this change.
        If calibrations.Count > 0 Then
            Messenger.Default.Send(Of Messages.YukonCalibrationsChangedMessage)(New Messages.YukonCalibrationsChangedMessage(calibrations, selectedCalibration))
        End If
    End Sub

    Private Sub RememberDeviceSerial(deviceInfo As YukonDeviceInfos)
        ' The serial is read from the Digitizer sensor-ID item of an AccuGold USB device. If that
        ' item is absent, LastDeviceSerial keeps its previous value.
        Dim idTriple = New MeasurementItemIdentifierTriple(ItemTypes.SensorID, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice)
        If deviceInfo.Infos.Contains(idTriple) Then
            Dim serialValue As ValueOfString = TryCast(deviceInfo.Infos(idTriple).Result, ValueOfString)
            _applicationSettings.LastDeviceSerial = serialValue.Data
        End If
    End Sub

    Private Sub PopulateDeviceInfos(descriptors As YukonDataDictionary)
        Dim deviceInfo = YukonDeviceInfosConverter.Convert(descriptors)
        Messenger.Default.Send(Of YukonDeviceInfoChangedMessage)(New YukonDeviceInfoChangedMessage(deviceInfo))
        RememberDeviceSerial(deviceInfo)
    End Sub

    ''' <summary>
    ''' Unsubscribing happens only when disposing is True and the adapter is not yet disposed;
    ''' _isDisposed is set even on the non-disposing path.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me._isDisposed Then
            If disposing Then
                RemoveHandler Me._settingsReporter.SettingsChanged, AddressOf OnSettingsChanged
                Messenger.Default.Unregister(Of RequestSetSettingsMessage)(Me, AddressOf OnRequestSetSettingsMessage)
                Messenger.Default.Unregister(Of RequestGetSettingsMessage)(Me, AddressOf OnRequestGetSettingsMessage)
            End If
        End If
        Me._isDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
End Namespace
