' Backs the main measurement screen by keeping one measurement/profile pair and exposing its
' matrix of result items, the wave preview and the menu and toolbar commands. Its constructor
' builds the wave preview, the automatic profile adjuster and the preferred item type injector
' around the collection's AutoProfile, then picks the first profile for the pair. A
' SelectedMeasurementChangedMessage flows into SelectedMeasurementChanged, which stores the
' measurement in the pair, reshapes the auto profile when it is active and rebuilds the matrix.
' Later PropertyChanged events from the pair re-run the adjustment and the rebuild. Most commands
' only send messenger messages for other parts to handle, and Dispose unhooks and disposes the
' objects this class created.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Telemetry
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Common
Imports Obdedex.MeasurementFramework.Converters
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Header
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Wave
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.CommonTypes.Profiles

Namespace ViewModels.MeasurementViewModels.Main

	Public Class MeasurementMainViewModel

		Inherits MeasurementViewModelBase

		''' <summary>
		''' The constructor writes a Warn entry with the instance hash code through this logger, so
		''' each construction of the view model shows up in the log.
		''' </summary>
		Private Shared ReadOnly Log As New Logger("Talbelia.AccuGold.ViewModel.RuntimeViewModels.MeasurementViewModels.Main.MeasurementMainViewModel")

		' ReSharper disable InconsistentNaming
		Public Property Content As String = "Main View From ViewModel"
		' ReSharper restore InconsistentNaming

		Private ReadOnly _previewWaveViewModel As PreviewWaveViewModel
		Private ReadOnly _profileMenuViewModel As ProfileMenuViewModel
		Private ReadOnly _profileAdjuster As AutomaticProfileAdjuster
		Private ReadOnly _clipboardWrapper As IWrapTheClipboard
		Private ReadOnly _settingsWrapper As SettingsWrapper
		Private ReadOnly _preferredItemTypesInjector As PreferredItemTypesInjector
		Private ReadOnly _rawDataExporter As IExportRawData

		''' <summary>
		''' Assigned only in the constructor, where it supplies the AutoProfile for the wave preview
		''' and the adjuster, and the first profile for the pair.
		''' </summary>
		Private _profileCollection As ViewingProfileCollectionViewModel
		''' <summary>
		''' Backing field for MatrixItems: InitMatrixItems writes it directly without notification,
		''' while BuildMatrixItems goes through the setter so bindings are told.
		''' </summary>
		Private _matrixItems As MeasurementItemCollection
		Private _currentMeasurementIsNotFinished As Boolean

		''' <summary>
		''' Declared WithEvents so that PairPropertyChanged receives the pair's PropertyChanged
		''' events; the pair is created once in the constructor and holds the shown measurement and
		''' the selected profile.
		''' </summary>
		Private WithEvents _pair As MeasurementDisplayProfilePair

		''' <summary>
		''' In design mode InitCommands is not run, so this list and every command property below
		''' return Nothing.
		''' </summary>
		Public ReadOnly Property Commands As List(Of ViewModelBase)
			Get
				Return _commands
			End Get
		End Property

		Public ReadOnly Property MaximizeMatrixCommand As RelayCommand
			Get
				Return _maximizeMatrixCommand
			End Get
		End Property

		' ReSharper disable InconsistentNaming
		Public ReadOnly Property EditProfileCommand As RelayCommand
			Get
				Return _editProfileCommand
			End Get
		End Property
		' ReSharper restore InconsistentNaming

		Public ReadOnly Property ChangeMatrixItemForCustomProfileCommand As RelayCommand(Of ReadOnlyCollection(Of Object))
			Get
				Return _changeMatrixItemForCustomProfileCommand
			End Get
		End Property

		Public ReadOnly Property CopyToClipboardCommand As RelayCommand(Of MeasurementItem)
			Get
				Return _copyToClipboardCommand
			End Get
		End Property

		Public ReadOnly Property OpenSettingsMenuCommand As RelayCommand
			Get
				Return _openSettingsMenuCommand
			End Get
		End Property

		Public ReadOnly Property ReanalyzeCommand As RelayCommand
			Get
				Return _reanalyzeCommand
			End Get
		End Property

		Public ReadOnly Property StartNewJournalSessionCommand As RelayCommand
			Get
				Return _startNewJournalSessionCommand
			End Get
		End Property

		' ReSharper disable once InconsistentNaming
		Public ReadOnly Property PreviewWaveViewModel As PreviewWaveViewModel
			Get
				Return _previewWaveViewModel
			End Get
		End Property

		' ReSharper disable once InconsistentNaming
		Public ReadOnly Property ProfileCollection As ViewingProfileCollectionViewModel
			Get
				Return _profileCollection
			End Get
		End Property

		Public Property MatrixItems As MeasurementItemCollection
			Get
				Return _matrixItems
			End Get
			Private Set(value As MeasurementItemCollection)
				_matrixItems = value
				RaisePropertyChanged(NameOf(Me.MatrixItems))
			End Set
		End Property

		''' <summary>
		''' Delegates to the matrix result selection menu created in the constructor.
		''' </summary>
		Public ReadOnly Property MatrixMenuItems As ReadOnlyCollection(Of ResultSelectionMenuItem)
			Get
				Return _resultSelectionMenuViewModel.MenuItems
			End Get
		End Property

		Public ReadOnly Property Pair As MeasurementDisplayProfilePair
			Get
				Return _pair
			End Get
		End Property

		Public ReadOnly Property IsProfileCustomizationEnabled As Boolean
			Get
				' Uses an exact type comparison, so a type derived from CustomProfile yields False
				' here, and Nothing yields False.
				Return _pair.Profile IsNot Nothing AndAlso _pair.Profile.GetType() Is GetType(CustomProfile)
			End Get
		End Property
		''' <summary>
		''' The getter reads any profile and returns 0 when none is selected; the setter only writes
		''' through for a CustomProfile, ignores other profiles, and raises no change notification
		''' itself.
		''' </summary>
		Public Property CustomProfileRowCount As Integer
			Get
				Return If(_pair.Profile Is Nothing, 0, _pair.Profile.Rows)
			End Get
			Set(value As Integer)
				If _pair.Profile Is Nothing Then
					Return
				End If

				Dim customProfile = TryCast(_pair.Profile, CustomProfile)
				If customProfile IsNot Nothing Then
					customProfile.Rows = value
				End If
			End Set
		End Property

		Public Property CustomProfileColumnCount As Integer
			Get
				Return If(_pair.Profile Is Nothing, 0, _pair.Profile.Columns)
			End Get
			Set(value As Integer)
				If _pair.Profile Is Nothing Then
					Return
				End If

				Dim customProfile = TryCast(_pair.Profile, CustomProfile)
				If customProfile IsNot Nothing Then
					customProfile.Columns = value
				End If
			End Set
		End Property

		Public Property IsMatrixWindowStayOnTopEnabled As Boolean
			Get
				' The value lives in the settings wrapper, not in this object; the setter raises
				' PropertyChanged so bindings read the new value.
				Return _settingsWrapper.IsMatrixWindowStayOnTopEnabled
			End Get
			Set(value As Boolean)
				_settingsWrapper.IsMatrixWindowStayOnTopEnabled = value
				RaisePropertyChanged(NameOf(IsMatrixWindowStayOnTopEnabled))
			End Set
		End Property

		Public Property CurrentMeasurementIsNotFinished As Boolean
			Get
				' Set by SelectedMeasurementChanged: True only when a measurement is selected and
				' its state is not Finished.
				Return _currentMeasurementIsNotFinished
			End Get
			Set
				_currentMeasurementIsNotFinished = Value
				RaisePropertyChanged(NameOf(CurrentMeasurementIsNotFinished))
			End Set
		End Property

		' ReSharper disable once ConvertToAutoProperty
		Public ReadOnly Property ProfileMenuViewModel As ProfileMenuViewModel
			Get
				Return _profileMenuViewModel
			End Get
		End Property

		' ReSharper disable once ConvertToAutoProperty
		Public ReadOnly Property ResultSelectionMenuViewModel As ResultSelectionMenuViewModel
			Get
				Return _resultSelectionMenuViewModel
			End Get
		End Property

		Public Sub New(settingsWrapper As SettingsWrapper, viewingProfileCollectionViewModel As ViewingProfileCollectionViewModel)
			' Convenience constructor that supplies a new bandwidth filter, clipboard wrapper and
			' raw data exporter, and the default messenger.
			Me.New(New BandwidthFilterViewModel(), New ClipboardWrapper(), settingsWrapper, Messenger.Default, viewingProfileCollectionViewModel, New RawDataExporter())
		End Sub

		Public Sub New(bandwidthFilterViewModel As BandwidthFilterViewModel, clipboardWrapper As IWrapTheClipboard, settingsWrapper As SettingsWrapper, messenger As IMessenger, viewingProfileCollectionViewModel As ViewingProfileCollectionViewModel, rawDataExporter As IExportRawData)
			MyBase.New(messenger)
			Log.Warn($"Enter::{Me.GetHashCode()}")

			_profileCollection = viewingProfileCollectionViewModel
			' The wave preview and the adjuster are both built from the collection's AutoProfile;
			' the injector on the next lines needs the adjuster, so it must be created after it.
			_previewWaveViewModel = New PreviewWaveViewModel(bandwidthFilterViewModel, _profileCollection.AutoProfile, settingsWrapper)
			_profileAdjuster = AutomaticProfileAdjusterFactory.Create(Of MeasureViewProfileMapper)(_profileCollection.AutoProfile)
			_preferredItemTypesInjector = New PreferredItemTypesInjector(_profileAdjuster, settingsWrapper)
			_clipboardWrapper = clipboardWrapper
			_settingsWrapper = settingsWrapper
			_rawDataExporter = rawDataExporter
			_pair = New MeasurementDisplayProfilePair()
			' With no measurement yet, the auto profile is shaped for the Multi sensor before the
			' pair receives a profile.
			AdjustProfileIfMeasurementIsNothing()

			' If the collection is empty, Profile stays Nothing, the row and column counts report
			' 0 and customization is disabled.
			_pair.Profile = _profileCollection.FirstOrDefault()
			_profileMenuViewModel = New ProfileMenuViewModel(_profileCollection, _pair)

			_resultSelectionMenuViewModel = New MatrixResultSelectionMenuViewModel()

			' In design mode no commands exist and no messenger registrations are made; the matrix
			' items and the injector handler are still set up.
			If (Not IsInDesignMode) Then
				InitCommands()
				InitMessaging()
			End If
			InitMatrixItems()

			' The handler is removed again in Dispose.
			AddHandler _preferredItemTypesInjector.PreferredItemTypesChanged, AddressOf OnPreferredAutoProfileItemTypeChanged
		End Sub


		Private Sub InitCommands()
			_maximizeMatrixCommand = New TrackingRelayCommand(AddressOf OnMaximizeMatrix, "MeasurementMainViewModel", "MaximizeMatrix")
			_editProfileCommand = New TrackingRelayCommand(AddressOf OnEditProfile, "MeasurementMainViewModel", "EditProfile")
			_changeMatrixItemForCustomProfileCommand = New TrackingRelayCommand(Of ReadOnlyCollection(Of Object))(AddressOf OnChangeMatrixItemForCustomProfile, AddressOf CanChangeMatrixItemForCustomProfile, "MeasurementMainViewModel", "ChangeMatrixItemForCustomProfile")
			_copyToClipboardCommand = New TrackingRelayCommand(Of MeasurementItem)(AddressOf OnCopyToClipboard, "MeasurementMainViewModel", "CopyToClipboard")
			_openSettingsMenuCommand = New TrackingRelayCommand(AddressOf OnOpenSettingsMenu, "MeasurementMainViewModel", "OpenUnitSettings")
			_reanalyzeCommand = New TrackingRelayCommand(AddressOf OnReanalyze, AddressOf CanReanalyze, "MeasurementMainViewModel", "ReAnalyze")
			_startNewJournalSessionCommand = New TrackingRelayCommand(AddressOf OnStartNewJournalSession, "MeasurementMainViewModel", "StartNewJournalSession")

			' Wraps the relay commands as UI command view models; the export entry reuses the wave
			' preview's command, and the layout customization entry is built without a relay
			' command.
			_commands = New List(Of ViewModelBase) From {
				New StartNewJournalSessionUICommand(_startNewJournalSessionCommand),
				New ExportWaveToExcelUICommand(_previewWaveViewModel.ExportWaveToExcelUICommand.Command),
				New OpenSettingsCommand(_openSettingsMenuCommand),
				New EditMatrixProfileCommand(_editProfileCommand),
				New CustomizeMatrixLayoutUICommand(),
				New ReanalyzeUICommand(_reanalyzeCommand)
			}
		End Sub

		'###############################################
		'COMMANDS
		'###############################################
		Private _maximizeMatrixCommand As RelayCommand
		Private _editProfileCommand As RelayCommand
		Private _changeMatrixItemForCustomProfileCommand As RelayCommand(Of ReadOnlyCollection(Of Object))
		Private _copyToClipboardCommand As RelayCommand(Of MeasurementItem)
		Private _openSettingsMenuCommand As RelayCommand
		Private _reanalyzeCommand As RelayCommand
		Private _startNewJournalSessionCommand As RelayCommand
		Private _commands As List(Of ViewModelBase)
		Private _resultSelectionMenuViewModel As ResultSelectionMenuViewModel

		Private Sub OnChangeMatrixItemForCustomProfile(parameter As ReadOnlyCollection(Of Object))
			Dim customProfile = TryCast(_pair.Profile, CustomProfile)
			' The parameter must hold exactly two elements; any other shape, or a profile that is
			' not a CustomProfile, makes the command do nothing.
			If customProfile Is Nothing OrElse parameter Is Nothing OrElse parameter.Count <> 2 Then
				Return
			End If

			EvaluateParameterAndChangeItemType(customProfile, parameter)
		End Sub

		Private Sub OnCopyToClipboard(value As MeasurementItem)
			' Runs the binding converters by hand: the values array is the item followed by its
			' result data, and the other converter arguments are left Nothing.
			Dim numberText = New MeasurementItemResultDataToValue().Convert(New Object() {value, value.Result.Data}, Nothing, Nothing, Nothing)
			Dim unitText = New MeasurementItemResultDataToUnit().Convert(New Object() {value, value.Result.Data}, Nothing, Nothing, Nothing)
			Log.Log(LogLevel.Gmt, numberText & " " & unitText)

			_clipboardWrapper.Clear()
			' The clipboard gets number, tab, unit, whereas the log line above joins them with a
			' space.
			_clipboardWrapper.SetText(numberText & ControlChars.Tab & unitText)

			' A confirmation toast that hides itself after 2000 ms.
			Dim toast = New ToastInfo(ViewModelResources.Toast_ClipboardCopy_Title, ToastClosingMode.AutoHide) With {.AutoHideTimeoutInMilliSeconds = 2000}
			Dim message = New ShowToastMessage(toast)
			MessengerInstance.Send(message)
		End Sub

		Private Sub EvaluateParameterAndChangeItemType(customProfile As CustomProfile, parameter As ReadOnlyCollection(Of Object))
			' Element 0 is the identifier of the matrix cell being replaced and element 1 the menu
			' entry chosen for it; only the item, sensor and device types of the new entry are
			' passed on.
			Dim oldId = TryCast(parameter(0), MeasurementItemIdentifierTriple)
			Dim profileItem = TryCast(parameter(1), ResultSelectionMenuItem)
			Dim newId = profileItem.Identifier

			If (newId Is Nothing OrElse oldId Is Nothing) Then
				Return
			End If

			customProfile.ChangeItemType(oldId, newId.ItemType, newId.SensorType, newId.DeviceType)
			' Asks for the profiles to be saved after the custom profile has been changed.
			MessengerInstance.Send(New SaveProfilesMessage())
		End Sub

		Private Function CanChangeMatrixItemForCustomProfile() As Boolean
			Return TypeOf _pair.Profile Is CustomProfile
		End Function

		Private Sub OnMaximizeMatrix()
			MessengerInstance.Send(New ShowMatrixWindowMessage())
		End Sub

		Private Sub OnEditProfile()
			MessengerInstance.Send(New ShowProfileMenuMessage(_profileCollection, _pair))
		End Sub

		Private Sub OnOpenSettingsMenu()
			MessengerInstance.Send(New ShowSettingsMenuMessage())
		End Sub

		Private Sub OnReanalyze()
			' Availability is checked again when the command runs; without raw data a warning
			' toast is shown that the user must confirm.
			If _rawDataExporter.IsRawDataAvailable Then
				MessengerInstance.Send(New ShowReanalyzeDialogMessage())
			Else
				MessengerInstance.Send(New ShowToastMessage(New ToastWarning(ViewModelResources.Toast_ReanalizingRawDataMissing_Title, ViewModelResources.Toast_ReanalizingRawDataMissing_Body, ToastClosingMode.WithUserConfirmation)))
			End If
		End Sub

		Private Function CanReanalyze() As Boolean
			' Enabled only when a measurement is shown and the exporter reports raw data.
			Return _pair.Measurement IsNot Nothing AndAlso _rawDataExporter.IsRawDataAvailable
		End Function

		Private Sub OnStartNewJournalSession()
			' Records a telemetry event before the message is sent.
			Telemetry.Current.TrackEvent("Journal", "Command", "NewSession")
			MessengerInstance.Send(New StartNewJournalSessionMessage())
		End Sub

		Private Sub InitMessaging()
			MessengerInstance.Register(Of SelectedMeasurementChangedMessage)(Me, AddressOf OnSelectedMeasurementChanged)
			MessengerInstance.Register(Of UnitFormatChangedMessage)(Me, AddressOf OnUnitFormatCHanged)

			MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me,
				Sub(msg)
					' The header is rebuilt so that its texts are produced again,
					' RaisePropertyChanged with an empty name signals that all properties changed,
					' and the matrix is asked to refresh.
					Header = New MeasurementHeader(_pair.Measurement)
					RaisePropertyChanged("")
					MessengerInstance.Send(New RequestMatrixRefreshMessage())
				End Sub)

			MessengerInstance.Register(Of YukonDeviceInfoChangedMessage)(Me, AddressOf OnDeviceInfoChangedMessage)
		End Sub

		Private Sub OnDeviceInfoChangedMessage(message As YukonDeviceInfoChangedMessage)
			' Device info only reshapes the auto profile while no measurement is shown, using the
			' sensor type of each SensorIsPresent item that the device reports.
			If _pair.Measurement Is Nothing Then
				Dim sensorItems = message.Content.Infos.Items(ItemTypes.SensorIsPresent).ToList()
				Dim sensors = sensorItems.Select(Function(x) x.IdentifierTriple.SensorType).ToList()
				_profileAdjuster.AdjustProfileToSensors(sensors, Nothing)
			End If
		End Sub

		Private Sub OnSelectedMeasurementChanged(message As SelectedMeasurementChangedMessage)
			Log.Debug("MeasurementMainViewModel: SelectedMeasurementChanged received")
			SelectedMeasurementChanged(message.Content)
		End Sub

		Private Sub OnUnitFormatCHanged(message As UnitFormatChangedMessage)
			' A unit format change needs no new data, only a matrix refresh request.
			MessengerInstance.Send(New RequestMatrixRefreshMessage())
		End Sub

		'###############################################
		' Public Methods
		'###############################################
		Public Sub SelectedMeasurementChanged(measurement As SingleMeasurement)
			' Compared by reference. A different measurement, including Nothing, is stored and the
			' matrix rebuilt; with Nothing the profile adjustment is skipped but the rebuild still
			' runs. The same non-null measurement only re-adjusts the profile. Nothing followed by
			' Nothing changes nothing except the header below.
			If _pair.Measurement IsNot measurement Then 'new measurement
				Log.Debug("New Measurement - Rebuilding Matrix")
				_pair.Measurement = measurement 'order is important
				AdjustProfileIfNecessary(measurement) 'change profile to mirror selected measurement, if there is any
				BuildMatrixItems()
			ElseIf _pair.Measurement IsNot Nothing Then 'same measurement
				AdjustProfileIfNecessary(measurement)
			End If

			Header = New MeasurementHeader(_pair.Measurement)
			' Example: Nothing gives False, a Finished measurement gives False, and any other
			' state gives True.
			CurrentMeasurementIsNotFinished = If(measurement Is Nothing, False, measurement.MeasurementState <> MeasurementState.Finished)
		End Sub

		'###############################################
		' Private Methods
		'###############################################

		Private Sub OnPreferredAutoProfileItemTypeChanged(sender As Object, e As EventArgs)
			' When the preferred item types change, the auto profile is rebuilt: for the Multi
			' sensor if no measurement is shown, otherwise for the current measurement.
			Dim measurement = _pair.Measurement
			If measurement Is Nothing Then
				AdjustProfileIfMeasurementIsNothing()
			Else
				AdjustProfileIfNecessary(measurement)
			End If
		End Sub

		Private Sub AdjustProfileIfMeasurementIsNothing()
			_profileAdjuster.AdjustProfileToSensors({Sensors.Multi}, Nothing)
		End Sub

		Private Sub AdjustProfileIfNecessary(measurement As SingleMeasurement)
			' Adjusts only when the pair's selected profile has the same Id as the adjuster's
			' profile, so a profile the user picked is left as it is.
			If measurement IsNot Nothing AndAlso _profileAdjuster IsNot Nothing AndAlso _pair.Profile IsNot Nothing AndAlso _pair.Profile.Id = _profileAdjuster.Profile.Id Then
				'check whether Profile is Autoprofile
				Log.Debug("Adjusting Matrix Profile")
				_profileAdjuster.AdjustProfileToMeasurement(measurement)
			End If
		End Sub

		Private Sub InitMatrixItems()
			' Plain field assignment with no change notification; it is called from the
			' constructor.
			_matrixItems = _pair.ProfileMeasurementItems
		End Sub

		Private Sub BuildMatrixItems()
			' The collection is replaced and notified only when it is Nothing or differs from the
			' pair's current items, so an unchanged collection raises no event.
			If MatrixItems Is Nothing OrElse Not MatrixItems.Equals(_pair.ProfileMeasurementItems) Then
				MatrixItems = _pair.ProfileMeasurementItems
			End If
		End Sub

		Private Sub PairPropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _pair.PropertyChanged
			' A Measurement change needs no action here, because SelectedMeasurementChanged
			' already handles it. A Profile change only refreshes the customization flag. A change
			' of the profile items re-adjusts the auto profile, then rebuilds the matrix.
			Select Case e.PropertyName
				Case NameOf(_pair.Measurement)
				Case NameOf(_pair.Profile)
					RaisePropertyChanged(NameOf(IsProfileCustomizationEnabled))
				Case NameOf(MeasurementDisplayProfilePair.ProfileMeasurementItems)
					AdjustProfileIfNecessary(_pair.Measurement)

					BuildMatrixItems()

					RaisePropertyChanged(NameOf(IsProfileCustomizationEnabled))
				Case Else
					Return
			End Select
		End Sub

		Protected Overrides Sub Dispose(disposing As Boolean)
			' Unhooks the injector event before disposing the injector and the wave preview that
			' this instance created, then lets the base class dispose.
			RemoveHandler _preferredItemTypesInjector.PreferredItemTypesChanged, AddressOf OnPreferredAutoProfileItemTypeChanged
			_preferredItemTypesInjector.Dispose()
			_previewWaveViewModel.Dispose()
			MyBase.Dispose(disposing)
		End Sub

	End Class

End Namespace
