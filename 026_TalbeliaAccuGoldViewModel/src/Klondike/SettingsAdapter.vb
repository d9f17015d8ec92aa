' Connects the device client's settings interfaces to the default messenger in both directions.
' Outgoing: each RequestSetSettingsMessage is converted pair by pair and pushed to the settings
' setter. Incoming: each SettingsChanged event from the reporter becomes three messages (settings,
' calibrations and device information), and the device serial is stored in the application
' settings. Both paths share the converter field, so requests are converted with whichever
' converter the latest settings event built. Dispose undoes the event hookup and the messenger
' registration made in the constructor.
Imports Talbelia.AccuGold.ViewModel.Klondike
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Klondike.KlondikeClient
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Obdedex.LogWrapper

Namespace Klondike

  ''' <summary>
  ''' Adapter in front of the KlondikeClient to intercept the messaging with the client and to decouple some communication stuff.
  ''' </summary>
  Public Class SettingsAdapter
    Implements IDisposable
    Private Shared ReadOnly Log As Obdedex.LogWrapper.Logger = New Obdedex.LogWrapper.Logger(GetType(SettingsAdapter).FullName)


    Private ReadOnly _settingsReporter As Contracts.IReportKlondikeSettings
    Private ReadOnly _settingsSetter As Contracts.ISetKlondikeSettings
    Private _isDisposed As Boolean

    Private ReadOnly _applicationSettings As SettingsWrapper
    ''' <summary>
    ''' Starts as a plain converter and is replaced by a descriptor-based one on every settings
    ''' event.
    ''' </summary>
    Private _klondikeSettingsConverter As KlondikeSettingsConverter

    ''' <summary>
    ''' This is the constructor
    ''' </summary>
    Public Sub New(settingsReporter As Contracts.IReportKlondikeSettings, settingsSetter As Contracts.ISetKlondikeSettings, applicationSettings As SettingsWrapper)
      _settingsReporter = settingsReporter
      _settingsSetter = settingsSetter
      _applicationSettings = applicationSettings
      _klondikeSettingsConverter = New KlondikeSettingsConverter()
      Messenger.Default.Register(Of RequestSetSettingsMessage)(Me, AddressOf OnRequestSetSettingsMessage)
      AddHandler _settingsReporter.SettingsChanged, AddressOf OnSettingsChanged
    End Sub

    Private Sub OnRequestSetSettingsMessage(msg As RequestSetSettingsMessage)

      Log.Log(LogLevel.Trace, "Enter")

      ' Each entry is an Item1/Item2 pair converted on its own, so one request can cause several
      ' SetSettings calls, one per pair. Pairs that convert to an empty dictionary are dropped
      ' without a call.
      For Each setting In msg.Settings
        Dim convertedSettings As KlondikeDataDictionary
        convertedSettings = _klondikeSettingsConverter.Convert(
          setting.Item1, setting.Item2)

        If convertedSettings.Any() Then
          _settingsSetter.SetSettings(convertedSettings)
        End If
      Next

    End Sub

    Private Sub OnSettingsChanged(sender As Object, e As Talbelia.Klondike.KlondikeClient.Contracts.KlondikeSettingsChangedEventArgs)
      Log.Log(LogLevel.Trace, "Enter")

      ' PopulateSettings runs first and rebuilds the shared converter, which later set requests
      ' will use.
      PopulateSettings(e.Settings, e.Descriptors)
      PopulateCalibrations(e.Settings, e.Descriptors)
      PopulateDeviceInfos(e.Descriptors)
    End Sub

    Private Sub PopulateSettings(settings As Contracts.KlondikeDataDictionary, descriptors As Contracts.KlondikeDataDictionary)
      ' Building from the latest descriptors means set requests are converted against the same
      ' descriptors as the last reported settings.
      _klondikeSettingsConverter = KlondikeSettingsConverterFactory.Create(descriptors)
      Dim settingList As List(Of KlondikeSetting) = _klondikeSettingsConverter.Convert(settings, descriptors)
      Dim msg = New KlondikeSettingsChangedMessage(settingList)
      Messenger.Default.Send(msg)

    End Sub

    Private Shared Sub PopulateCalibrations(settings As Contracts.KlondikeDataDictionary, descriptors As Contracts.KlondikeDataDictionary)

      Dim calibrations As Collections.ObjectModel.ReadOnlyCollection(Of KlondikeCalibration)
      calibrations = KlondikeCalibrationsConverter.Convert(descriptors)
      Dim selectedCalibration As KlondikeCalibration
      selectedCalibration = KlondikeCalibrationsConverter.FilterForSelectedCalibrationAndConvert(settings, calibrations)
      ' The selected calibration is computed in every case, but no message is sent when the
      ' descriptors yield no calibrations, so an empty list never reaches listeners.
      If calibrations.Count > 0 Then
        Dim msg As New KlondikeCalibrationsChangedMessage(calibrations, selectedCalibration)
        Messenger.Default.Send(msg)
      End If
    End Sub

    Private Sub PopulateDeviceInfos(ByVal descriptors As Contracts.KlondikeDataDictionary)
      Dim infos As KlondikeDeviceInfos = KlondikeDeviceInfosConverter.Convert(descriptors)
      Dim msg As New KlondikeDeviceInfoChangedMessage(infos)
      ' Unlike calibrations, device information is sent on every settings event. The serial is
      ' stored only after the message has gone out.
      Messenger.Default.Send(msg)
      RememberDeviceSerial(infos)
    End Sub

    Private Sub RememberDeviceSerial(ByVal deviceInfo As KlondikeDeviceInfos)
      Dim key As Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple =
        New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(
          ItemTypes.SensorID,
          Sensors.Digitizer,
          DeviceTypes.AccuGoldUsbDevice
        )
      ' The serial is stored only when the infos hold the SensorID/Digitizer/AccuGoldUsbDevice
      ' key. Otherwise LastDeviceSerial keeps its previous value.
      If deviceInfo.Infos.Contains(key) Then
        Dim serialValue As Obdedex.MeasurementFramework.Values.ValueOfString = TryCast(deviceInfo.Infos.Item(key).Result, Obdedex.MeasurementFramework.Values.ValueOfString)
        Me._applicationSettings.LastDeviceSerial = serialValue.Data
      End If
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
      ' A second call does nothing. _isDisposed is set even when disposing is False, and in that
      ' case nothing is detached.
      If Not _isDisposed Then
        If disposing Then
          RemoveHandler _settingsReporter.SettingsChanged, AddressOf OnSettingsChanged
          Messenger.Default.Unregister(Of RequestSetSettingsMessage)(Me, AddressOf OnRequestSetSettingsMessage)
        End If
      End If
      _isDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub
  End Class
End Namespace
