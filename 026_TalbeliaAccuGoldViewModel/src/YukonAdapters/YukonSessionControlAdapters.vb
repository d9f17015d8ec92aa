' Turns messenger requests into starts and stops of a device session and adds extra behaviour
' around the session and its settings. Both adapters register message handlers in their
' constructors and remove them in DisposeInternal. YukonSessionControlAdapter also passes the
' initial preset path from a message to InitialProfileYukonClientDecorator. That decorator keeps
' the path, which can come from either the message or a settings report, and sends it as profile
' settings once the wrapped controller runs its after-start callback. YukonSettingsDecorator
' passes settings reports on with itself as the sender, after adding a connection-type descriptor.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace YukonAdapters
''' <summary>
''' Handles only the open, close and application-close messages; there is no initial preset handling
''' here.
''' </summary>
Public Class DefaultYukonSessionControlAdapter
	Inherits SessionControlAdapterBase

	Private Shared ReadOnly _log As Logger = New Logger(GetType(DefaultYukonSessionControlAdapter).FullName)

	Public Sub New(sessionController As IControlAYukonSession, messenger As IMessenger)
		MyBase.New(sessionController, messenger)

		' Each Register is matched by an Unregister with the same type and handler in
		' DisposeInternal, so a message added here must also be added there.
		MessengerInstance.Register(Of RequestOpenDeviceConnectionMessage)(Me, AddressOf OnRequestOpenDeviceConnectionMessage)
		MessengerInstance.Register(Of RequestCloseDeviceConnectionMessage)(Me, AddressOf OnRequestCloseDeviceConnectionMessage)
		MessengerInstance.Register(Of CloseApplicationMessage)(Me, AddressOf OnCloseApplicationMessage)
	End Sub

	Private Sub OnRequestOpenDeviceConnectionMessage(msg As RequestOpenDeviceConnectionMessage)
		_log.Info(GetHashCode() & "::Enter")
		StartSession()
	End Sub

	Private Sub OnRequestCloseDeviceConnectionMessage(msg As RequestCloseDeviceConnectionMessage)
		_log.Info(GetHashCode() & "::Enter")
		StopSession()
	End Sub

	''' <summary>
	''' Closing the application stops the session in the same way as an explicit close request.
	''' </summary>
	Private Sub OnCloseApplicationMessage(msg As CloseApplicationMessage)
		_log.Info(GetHashCode() & "::Enter")
		StopSession()
	End Sub


	Protected Overrides Sub DisposeInternal()
		MessengerInstance.Unregister(Of RequestOpenDeviceConnectionMessage)(Me, AddressOf OnRequestOpenDeviceConnectionMessage)
		MessengerInstance.Unregister(Of RequestCloseDeviceConnectionMessage)(Me, AddressOf OnRequestCloseDeviceConnectionMessage)
		MessengerInstance.Unregister(Of CloseApplicationMessage)(Me, AddressOf OnCloseApplicationMessage)
	End Sub
End Class

''' <summary>
''' Like the default adapter, but it also forwards RequestSetInitialPresetMessage to the profile
''' decorator; that decorator is used here only to store the path.
''' </summary>
Public Class YukonSessionControlAdapter
	Inherits SessionControlAdapterBase
	Private Shared ReadOnly _log As Logger = New Logger(GetType(YukonSessionControlAdapter).FullName)
	Private ReadOnly _yukonSessionController As InitialProfileYukonClientDecorator


	Public Sub New(sessionController As IControlAYukonSession, yukonSessionController As InitialProfileYukonClientDecorator, messenger As IMessenger)
		MyBase.New(sessionController, messenger)
		_yukonSessionController = yukonSessionController
		MessengerInstance.Register(Of RequestSetInitialPresetMessage)(Me, AddressOf OnRequestSetInitialPresetMessage)
		MessengerInstance.Register(Of RequestOpenDeviceConnectionMessage)(Me, AddressOf OnRequestOpenDeviceConnectionMessage)
		MessengerInstance.Register(Of RequestCloseDeviceConnectionMessage)(Me, AddressOf OnRequestCloseDeviceConnectionMessage)
		MessengerInstance.Register(Of CloseApplicationMessage)(Me, AddressOf OnCloseApplicationMessage)
	End Sub

	''' <summary>
	''' The path is only stored here and takes effect at the next start callback; a null or empty
	''' path means no profile settings are sent.
	''' </summary>
	Private Sub OnRequestSetInitialPresetMessage(msg As RequestSetInitialPresetMessage)
		_log.Debug(GetHashCode() & "::Enter")
		_yukonSessionController.SetInitialProfileFilePath(msg.InitialPresetPath)
	End Sub

	Private Sub OnRequestOpenDeviceConnectionMessage(msg As RequestOpenDeviceConnectionMessage)
		_log.Info(GetHashCode() & "::Enter")
		StartSession()
	End Sub

	Private Sub OnRequestCloseDeviceConnectionMessage(msg As RequestCloseDeviceConnectionMessage)
		_log.Info(GetHashCode() & "::Enter")
		StopSession()
	End Sub

	Private Sub OnCloseApplicationMessage(msg As CloseApplicationMessage)
		_log.Info(GetHashCode() & "::Enter")
		StopSession()
	End Sub

	Protected Overrides Sub DisposeInternal()
		MessengerInstance.Unregister(Of RequestSetInitialPresetMessage)(Me, AddressOf OnRequestSetInitialPresetMessage)
		MessengerInstance.Unregister(Of RequestOpenDeviceConnectionMessage)(Me, AddressOf OnRequestOpenDeviceConnectionMessage)
		MessengerInstance.Unregister(Of RequestCloseDeviceConnectionMessage)(Me, AddressOf OnRequestCloseDeviceConnectionMessage)
		MessengerInstance.Unregister(Of CloseApplicationMessage)(Me, AddressOf OnCloseApplicationMessage)
	End Sub
End Class


Public Class InitialProfileYukonClientDecorator
	Implements IControlAYukonSessionWithActionAfterStart, IReportAYukonState, IDisposable
	Private Shared ReadOnly _log As Logger = New Logger(GetType(InitialProfileYukonClientDecorator).FullName)
	Private ReadOnly _sessionController As IControlAYukonSessionWithActionAfterStart
	Private ReadOnly _settingsSetter As ICanSetYukonSettings
	Private ReadOnly _settingsReporter As IReportYukonSettings
	''' <summary>
	''' Written both by SetInitialProfileFilePath and by settings reports carrying the profile path
	''' key; the last write wins, and the value is read when the start callback runs, not when Start
	''' is called.
	''' </summary>
	Private _initialProfilePath As String

	Public Event StateChanged As EventHandler(Of YukonStateChangedEventArgs) Implements IReportAYukonState.StateChanged

	Public Sub New(sessionController As IControlAYukonSessionWithActionAfterStart, settingsSetter As ICanSetYukonSettings, settingsReporter As IReportYukonSettings)
		_sessionController = sessionController
		_settingsSetter = settingsSetter
		_settingsReporter = settingsReporter
		' Removed again in Dispose(True); without that, the reporter keeps this instance alive and
		' keeps overwriting the path.
		AddHandler _settingsReporter.SettingsChanged, AddressOf OnSettingsChanged
	End Sub

	Private Sub OnSettingsChanged(sender As Object, e As YukonSettingsChangedEventArgs)
		' Reports without this key leave the stored path unchanged.
		If e.Settings.ContainsKey("DgMeasurementProfileFilePath") Then
			_initialProfilePath = CStr(e.Settings.Item("DgMeasurementProfileFilePath"))
		End If
	End Sub

	Public Sub SetInitialProfileFilePath(path As String)
		_initialProfilePath = path
	End Sub

	''' <summary>
	''' The wrapped controller receives a lambda and decides when it runs; inside it, the caller's
	''' action (which may be Nothing) runs first, and then the stored profile is applied.
	''' </summary>
	Public Sub Start(action As Action) Implements IControlAYukonSessionWithActionAfterStart.Start
		_log.Trace("Enter")
		_sessionController.Start(
			Sub()
				_log.Trace("Enter")
				action?.Invoke()
				If Not String.IsNullOrEmpty(_initialProfilePath) Then
					Dim initialProfileSettings = BuildProfileModeAndProfileSelectionSettings(_initialProfilePath)
					_log.Trace("Applying initial profile path setting")
					_settingsSetter.SetSettings(initialProfileSettings)
				End If
				_log.Trace("Exit")
			End Sub)
		_log.Trace("Exit")
	End Sub

	''' <summary>
	''' Produces one dictionary holding both the measurement mode set to the custom-profile value
	''' and the converted profile path, so a single SetSettings call applies both.
	''' </summary>
	Private Shared Function BuildProfileModeAndProfileSelectionSettings(profilePath As String) As YukonDataDictionary
		Dim converter As New YukonSettingsConverter()
		Dim profileName = converter.Convert(ItemTypes.MeasurementProfileFilePath, New Obdedex.MeasurementFramework.Values.ValueOfString(profilePath))
		Return MergeYukonDataDictionary(converter.Convert(ItemTypes.MeasurementMode, YukonSettingsFactory.StandardMeasurementModeCustomProfileValue), profileName)
	End Function

	''' <summary>
	''' Copies all entries of item1, then all of item2, into a new dictionary and leaves both inputs
	''' unchanged.
	''' </summary>
	Private Shared Function MergeYukonDataDictionary(item1 As YukonDataDictionary, item2 As YukonDataDictionary) As YukonDataDictionary
		Dim mergedDataDictionary As New YukonDataDictionary
		item1.ToList.ForEach(Sub(x) mergedDataDictionary.Add(x.Key, x.Value))
		item2.ToList.ForEach(Sub(x) mergedDataDictionary.Add(x.Key, x.Value))
		Return mergedDataDictionary
	End Function

	''' <summary>
	''' The stored profile path is kept, so a later Start applies it again.
	''' </summary>
	Public Sub [Stop]() Implements IControlAYukonSessionWithActionAfterStart.Stop
		_log.Trace("Enter")
		_sessionController.Stop()
		_log.Trace("Exit")
	End Sub

	Private disposedValue As Boolean
	Protected Overridable Sub Dispose(disposing As Boolean)
		' The flag is set even when disposing is False, so a later Dispose() does not remove the
		' handler.
		If Not disposedValue Then
			If disposing Then
				RemoveHandler _settingsReporter.SettingsChanged, AddressOf OnSettingsChanged
			End If
		End If
		disposedValue = True
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

End Class

''' <summary>
''' The connection type is fixed at construction and added to every report that lacks it.
''' </summary>
Public Class YukonSettingsDecorator
	Implements IReportYukonSettings, IDisposable
	Private ReadOnly _client As IReportYukonSettings
	Private ReadOnly _connectionType As ConnectionInterfaceType

	Public Sub New(client As IReportYukonSettings, connectionType As ConnectionInterfaceType)
		_client = client
		_connectionType = connectionType
		AddHandler _client.SettingsChanged, AddressOf OnClientSettingsChanged
	End Sub

	Private Sub OnClientSettingsChanged(sender As Object, e As YukonSettingsChangedEventArgs)
		' A descriptor the client already supplied is kept; the change is made on the shared event
		' args, so other handlers of the client's event also see the added entry.
		If Not e.Descriptors.ContainsKey("DgConnectionType") Then
			e.Descriptors.Add("DgConnectionType", _connectionType.GetLabel)
		End If
		RaiseEvent SettingsChanged(Me, e)
	End Sub

	Public Event SettingsChanged As EventHandler(Of YukonSettingsChangedEventArgs) Implements IReportYukonSettings.SettingsChanged

	Private _disposedValue As Boolean
	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not _disposedValue Then
			If disposing Then
				RemoveHandler _client.SettingsChanged, AddressOf OnClientSettingsChanged
			End If
		End If
		_disposedValue = True
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
	End Sub
End Class
End Namespace
