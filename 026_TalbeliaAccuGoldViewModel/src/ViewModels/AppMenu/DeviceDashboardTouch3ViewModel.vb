' Shows the system information items of the connected device and compares the device's profile
' library version with a local library version passed in at construction. The constructor fills
' InfoItems first, because the version check reads the firmware and library versions back out of
' that list. It then registers for battery messages and creates the update command. Depending on
' the comparison it sends a firmware-outdated, device-library-outdated or local-library-outdated
' message, and only the device-library case sets IsUpdateAvailable. Battery data keeps arriving
' through the messenger until Cleanup unregisters the handler.
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.ViewModels.Helpers
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Additional
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Yukon.YukonProtocol.Commands


Namespace ViewModels.AppMenu

    Public Class DeviceDashboardTouch3ViewModel
        Inherits DeviceDashboardDeviceViewModelBase

        Private _batteryData As YukonBatteryData
        Private _isUpdateAvailable As Boolean
        Private _updateLibraryCommand As RelayCommand


        ''' <summary>
        ''' Returns Nothing when InfoItems has no FirmwareVersion entry. Version.TryParse then
        ''' fails, and VerifyDeviceProfileLibrary sends no message even if the library versions
        ''' differ.
        ''' </summary>
        Public ReadOnly Property FirmwareVersion As String
            Get
                Return InfoItems.
                    Where(Function(i) i.Item Is ItemTypes.FirmwareVersion).
                    FirstOrDefault?.Value
            End Get
        End Property

        ''' <summary>
        ''' Matches the item by reference and returns the raw string. GetTouchLibraryVersion does
        ''' its own matching by Id and its own parsing.
        ''' </summary>
        Public ReadOnly Property ProfileLibraryVersion As String
            Get
                Return InfoItems.
                        Where(Function(i) i.Item Is ItemTypes.ProfileLibraryVersion).
                        FirstOrDefault?.Value
            End Get
        End Property

        Public Property BatteryData As YukonBatteryData
            Get
                Return _batteryData
            End Get
            Private Set
                _batteryData = Value
                RaisePropertyChanged(NameOf(BatteryData))
            End Set
        End Property

        Public Property IsUpdateAvailable As Boolean
            Get
                Return _isUpdateAvailable
            End Get
            Protected Set(ByVal value As Boolean)
                _isUpdateAvailable = value
                RaisePropertyChanged(NameOf(IsUpdateAvailable))
            End Set
        End Property

        Public ReadOnly Property UpdateLibraryCommand As RelayCommand
            Get
                Return _updateLibraryCommand
            End Get
        End Property

        Public Sub New(ByVal messenger As IMessenger,
                       ByVal items As MeasurementItemCollection,
                       ByVal localLibraryVersion As String)
            MyBase.New(messenger)

            Dim types = New List(Of (ItemType As ItemType, SensorType As SensorType)) From {
                (ItemTypes.Serial, Sensors.System),
                (ItemTypes.FirmwareVersion, Sensors.System),
                (ItemTypes.HardwareVersion, Sensors.System),
                (ItemTypes.ImageVersion, Sensors.System),
                (ItemTypes.ProfileLibraryVersion, Sensors.System),
                (ItemTypes.EngineVersion, Sensors.System)
            }
            IsUpdateAvailable = False
            ' Must run before VerifyDeviceProfileLibrary, which reads FirmwareVersion and the
            ' device library version from InfoItems.
            InfoItems = FilterAndConvert(items, types)
            MessengerInstance.Register(Of YukonBatteryDataChangedMessage)(Me, AddressOf OnBatteryDataChangedMessage)
            VerifyDeviceProfileLibrary(localLibraryVersion)
            ' No CanExecute is given, so the command is always executable. It resends the
            ' device-library-outdated message whatever IsUpdateAvailable holds.
            _updateLibraryCommand = New RelayCommand(AddressOf OnUpdateCommand)
        End Sub

        ''' <summary>
        ''' Returns silently if the local version does not parse, if the device library version is
        ''' missing or unparsable (0.0), or if the two are equal. Example: local 2.1.0, device 2.0.0
        ''' and firmware 3.9.0 send the device-library message and set IsUpdateAvailable. With
        ''' firmware 3.8.4, only the firmware-outdated message is sent.
        ''' </summary>
        Private Sub VerifyDeviceProfileLibrary(ByVal localLibraryVersion As String)
            Dim localVersion As Version = Nothing
            Dim validLocalLibary As Boolean = Version.TryParse(localLibraryVersion, localVersion)
            If validLocalLibary Then
                Dim libraryVersion As Version = GetTouchLibraryVersion()
                ' 0.0 is the value GetTouchLibraryVersion returns when no usable library version
                ' exists, so that case is treated as nothing to compare.
                If (libraryVersion = New Version()) Then
                    Exit Sub
                End If
                ' Version compares every component, so "2.1" and "2.1.0" count as different. Their
                ' Build values are -1 and 0.
                If (localVersion = libraryVersion) Then
                    Exit Sub
                End If
                ' The comparison is component-wise, so firmware 3.8.10 is not below 3.8.5.
                Dim minTouchSupportingFeatureToggle As New Version(3, 8, 5)
                Dim touchFirmwareVersion As Version = Nothing
                Dim valid = Version.TryParse(FirmwareVersion, touchFirmwareVersion)
                If valid Then
                    ' Check if firmware is up to date
                    If (touchFirmwareVersion < minTouchSupportingFeatureToggle) Then
                        MessengerInstance.Send(New YukonDeviceFirmwareOutdatedMessage())
                        Exit Sub
                    End If

                    ' check if the yukon library version is outdated
                    If (localVersion > libraryVersion) Then
                        MessengerInstance.Send(New YukonDeviceProfileLibraryOutdatedMessage())
                        IsUpdateAvailable = True
                    ElseIf (localVersion < libraryVersion) Then
                        MessengerInstance.Send(New LocalProfileLibraryOutdatedMessage())
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Matches by Id rather than by reference, and if several items match, the last one wins.
        ''' TryParse leaves the variable Nothing on failure, so it is reset to 0.0 for the caller's
        ''' 0.0 check to catch it.
        ''' </summary>
        Private Function GetTouchLibraryVersion() As Version
            Dim touchVersion As New Version()
            For Each item As AdditionalInfoItem In InfoItems
                If (item.Item.Id = ItemTypes.ProfileLibraryVersion.Id) Then
                    If (Not Version.TryParse(item.Value, touchVersion)) Then
                        touchVersion = New Version()
                    End If
                End If
            Next

            Return touchVersion
        End Function

        Private Sub OnBatteryDataChangedMessage(ByVal message As YukonBatteryDataChangedMessage)
            BatteryData = message.Content
        End Sub

        ''' <summary>
        ''' Unregistering stops battery messages from updating an instance that
        ''' DeviceDashboardViewModel has already discarded. That class calls Cleanup before it
        ''' replaces or drops the device view model.
        ''' </summary>
        Public Overrides Sub Cleanup()
            MessengerInstance.Unregister(Of YukonBatteryDataChangedMessage)(Me, AddressOf OnBatteryDataChangedMessage)
            MyBase.Cleanup()
        End Sub

        Private Sub OnUpdateCommand()
            MessengerInstance.Send(New YukonDeviceProfileLibraryOutdatedMessage())
        End Sub

    End Class

End Namespace
