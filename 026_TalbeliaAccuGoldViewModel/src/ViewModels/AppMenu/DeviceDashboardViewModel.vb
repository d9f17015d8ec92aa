' Tracks which supported device is connected and builds the dashboard view models for it from
' messages. A device-info message is classified by its Type and ConnectionType strings. "PC" over
' USB with a digitizer sensor ID gives the AGDM view model. "T3" over the Wi-Fi access point gives
' the Touch 3 view model, fed with the local profile tree's file version. One sensor view model is
' then created per present sensor. A connection-lost message, or an info message matching neither
' case, cleans up and drops both the device and the sensor view models. Each transition re-raises
' the three connection flags and re-evaluates the copy command, which puts the device info items
' on the clipboard and reports the result as a toast.
Imports System.IO.Abstractions
Imports System.Text
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.ViewModels.Helpers
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels
Imports Talbelia.AccuGold.ViewModel.ViewModels.MeasurementViewModels.Additional
Imports Talbelia.Astatine.Yukon
Imports Obdedex.MeasurementFramework.Measurement
Imports Talbelia.Devices.AccuGold
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Yukon.YukonProtocol.Commands


Namespace ViewModels.AppMenu

    Public Class DeviceDashboardViewModel
        Inherits ViewModelBase
        Private ReadOnly _clipboardWrapper As IWrapTheClipboard
        Private _isConnected As Boolean
        Private _isAgdmConnected As Boolean
        Private _isAgTouch3Connected As Boolean
        Private _currentDeviceInfos As IDeviceDashboardDeviceViewModel
        Private _currentSensorInfos As List(Of DeviceDashboardSensorViewModel)
        Private _fileSystem As IFileSystem

        ''' <summary>
        ''' The getter ANDs with _isConnected, so ShowAsOffline can hide both device flags by
        ''' clearing one field while the device-type fields keep their values. Internal code writes
        ''' the backing fields directly and raises the change notifications itself, so this setter's
        ''' close-dialog message fires only for outside assignments that turn the flag from True to
        ''' False.
        ''' </summary>
        Public Property IsAgdmConnected As Boolean
            Get
                Return _isAgdmConnected And _isConnected
            End Get
            Set
                If (_isAgdmConnected AndAlso Not Value) Then
                    MessengerInstance.Send(New CloseDeviceDashboardDialogMessage())
                End If
                [Set](NameOf(IsAgdmConnected), _isAgdmConnected, Value)
            End Set
        End Property

        Public Property IsAgTouch3Connected As Boolean
            Get
                Return _isAgTouch3Connected And _isConnected
            End Get
            Set
                If (_isAgTouch3Connected AndAlso Not Value) Then
                    MessengerInstance.Send(New CloseDeviceDashboardDialogMessage())
                End If
                [Set](NameOf(IsAgTouch3Connected), _isAgTouch3Connected, Value)
            End Set
        End Property

        ''' <summary>
        ''' Has no backing field, so every change to the connection fields must be followed by a
        ''' manual RaisePropertyChanged for this name.
        ''' </summary>
        Public ReadOnly Property IsConnected As Boolean
            Get
                Return IsAgTouch3Connected Or IsAgdmConnected
            End Get
        End Property

        Public Property CurrentDeviceInfos As IDeviceDashboardDeviceViewModel
            Get
                Return _currentDeviceInfos
            End Get
            Set(ByVal value As IDeviceDashboardDeviceViewModel)
                [Set](NameOf(CurrentDeviceInfos), _currentDeviceInfos, value)
            End Set
        End Property

        Public Property CurrentSensorInfos As List(Of DeviceDashboardSensorViewModel)
            Get
                Return _currentSensorInfos
            End Get
            Set(ByVal value As List(Of DeviceDashboardSensorViewModel))
                [Set](NameOf(CurrentSensorInfos), _currentSensorInfos, value)
                ' IsCurrentSensorInfosEmpty is computed from the field, so it has to be re-raised
                ' whenever the list is replaced, including replacement with Nothing.
                RaisePropertyChanged(NameOf(IsCurrentSensorInfosEmpty))
            End Set
        End Property

        Public ReadOnly Property IsCurrentSensorInfosEmpty As Boolean
            Get
                Return _currentSensorInfos Is Nothing _
                   OrElse Not _currentSensorInfos.Any()
            End Get
        End Property

        ''' <summary>
        ''' Read-only auto-property. The constructor assigns its backing field
        ''' _CopyInfosToClipboardCommand directly.
        ''' </summary>
        Public ReadOnly Property CopyInfosToClipboardCommand As RelayCommand

        ''' <summary>
        ''' Uses the real clipboard and file system. The other overload accepts substitutes for
        ''' both.
        ''' </summary>
        Public Sub New(ByVal messenger As IMessenger)
            Me.New(messenger, New ClipboardWrapper(), New FileSystem())
        End Sub

        Public Sub New(ByVal messenger As IMessenger, ByVal clipboardWrapper As IWrapTheClipboard, ByVal fileSystem As IFileSystem)
            MyBase.New(messenger)
            _clipboardWrapper = clipboardWrapper
            _fileSystem = fileSystem
            ' CanExecute depends on CurrentDeviceInfos, so every path that replaces it calls
            ' RaiseCanExecuteChanged afterwards.
            _CopyInfosToClipboardCommand = New RelayCommand(AddressOf CopyInfosToClipboard, AddressOf CanCopyInfosToClipboard)

            MessengerInstance.Register(Of DeviceConnectionStateChangedMessage)(Me, AddressOf OnDeviceConnectionChangedMessage)
            MessengerInstance.Register(Of YukonDeviceInfoChangedMessage)(Me, AddressOf OnYukonDeviceInfoChangedMessage)
        End Sub

        Private Function CanCopyInfosToClipboard() As Boolean
            Return CurrentDeviceInfos IsNot Nothing
        End Function

        ''' <summary>
        ''' Any exception from building the text or from clipboard access is caught and shown as the
        ''' failure toast instead of propagating.
        ''' </summary>
        Private Sub CopyInfosToClipboard()
            Try
                Dim copyToClipboardString As String = ConvertInfoItemsToString(CurrentDeviceInfos.InfoItems)
                _clipboardWrapper.Clear()
                _clipboardWrapper.SetText(copyToClipboardString)
                ShowCopyInfosToClipboardSucceeded()
            Catch ex As Exception
                ShowCopyInfoToClipboardFailed()
            End Try
        End Sub

        ''' <summary>
        ''' Produces one line per item as label, tab, value. For example, label "Serial" and value
        ''' "123" give "Serial&lt;tab&gt;123" followed by a line break.
        ''' </summary>
        Private Function ConvertInfoItemsToString(ByVal items As List(Of AdditionalInfoItem)) As String
            Dim sb = New StringBuilder()
            For Each item As AdditionalInfoItem In items
                sb.Append(item.Item.LabelResource.Label)
                sb.Append(vbTab)
                sb.Append(item.Value)
                sb.AppendLine()
            Next

            Return sb.ToString()
        End Function

        Private Sub ShowCopyInfosToClipboardSucceeded()
            Dim message = New ToastSuccess(ViewModelResources.AppMenu_DeviceDashboard_Copy_Title,
                                           ViewModelResources.AppMenu_DeviceDashboard_Copy_Body,
                                           ToastClosingMode.AutoHide())
            MessengerInstance.Send(New ShowToastMessage(message))
        End Sub

        Private Sub ShowCopyInfoToClipboardFailed()
            Dim message = New ToastFail(ViewModelResources.PasteFailedDialogTitle,
                                           ViewModelResources.PasteFailedDialogBody,
                                           ToastClosingMode.AutoHide())
            MessengerInstance.Send(New ShowToastMessage(message))
        End Sub

        Private Sub OnDeviceConnectionChangedMessage(ByVal message As DeviceConnectionStateChangedMessage)
            ' Only a lost connection is acted on. Going online waits for the next device-info
            ' message, which carries what is needed to build the view models.
            If (message.Content = False) Then
                ShowAsOffline()
            End If
        End Sub

        ''' <summary>
        ''' _isConnected is cleared before the notifications, so the flag getters already report
        ''' False when the bindings read them. The close-dialog message is sent on every call.
        ''' </summary>
        Private Sub ShowAsOffline()
            _isConnected = False
            CleanupCurrentDeviceInfos()
            CleanupCurrentSensorInfos()

            RaisePropertyChanged(NameOf(IsAgTouch3Connected))
            RaisePropertyChanged(NameOf(IsAgdmConnected))
            RaisePropertyChanged(NameOf(IsConnected))

            CopyInfosToClipboardCommand.RaiseCanExecuteChanged()
            MessengerInstance.Send(New CloseDeviceDashboardDialogMessage())
        End Sub

        ''' <summary>
        ''' Calling Cleanup before dropping the reference lets the old view model unregister its
        ''' messenger handlers.
        ''' </summary>
        Private Sub CleanupCurrentDeviceInfos()
            If CurrentDeviceInfos Is Nothing Then
                Exit Sub
            End If

            CurrentDeviceInfos.Cleanup()
            CurrentDeviceInfos = Nothing
        End Sub

        Private Sub CleanupCurrentSensorInfos()
            If CurrentSensorInfos Is Nothing Then
                Exit Sub
            End If

            For Each sensor As DeviceDashboardSensorViewModel In CurrentSensorInfos
                sensor.Cleanup()
            Next

            CurrentSensorInfos = Nothing
        End Sub

        Private Sub OnYukonDeviceInfoChangedMessage(ByVal message As YukonDeviceInfoChangedMessage)
            Dim infoItems = message.Content.Infos
            ShowAsOnlineDependingOnDeviceAndConnectionType(infoItems)
        End Sub

        Private Sub ShowAsOnlineDependingOnDeviceAndConnectionType(ByVal infoItems As MeasurementItemCollection)
            ' Both flags are reset first, so an info message that matches neither device leaves
            ' everything disconnected.
            _isAgdmConnected = False
            _isAgTouch3Connected = False

            ' create a ViewModel depending on the type
            If infoItems.Contains(Of String)(ItemTypes.Type) AndAlso infoItems.Contains(Of String)(ItemTypes.ConnectionType) Then
                ' Only the first entry for each item type is used.
                Dim typeValue = TryCast(infoItems.Items(ItemTypes.Type).First().Result, ValueOfString)
                Dim connectionValue = TryCast(infoItems.Items(ItemTypes.ConnectionType).First().Result, ValueOfString)

                If IsAgdmViaUsb(typeValue, connectionValue, infoItems) Then
                    _isAgdmConnected = True
                    ' The previous device view model is cleaned up before replacement, even when
                    ' the new one is of the same type.
                    CleanupCurrentDeviceInfos()
                    CurrentDeviceInfos = New DeviceDashboardAGDMViewModel(MessengerInstance, infoItems)
                ElseIf IsAgTouch3ViaWifi(typeValue, connectionValue) Then
                    _isAgTouch3Connected = True
                    CleanupCurrentDeviceInfos()
                    ' The profile tree is loaded from the file system on every Touch 3 info
                    ' message. Its FileVersion is the local version that the new view model
                    ' compares against the device's library.
                    Dim tree As ProfileTree = (New ProfileTreeProvider).LoadTree(_fileSystem)
                    CurrentDeviceInfos = New DeviceDashboardTouch3ViewModel(MessengerInstance, infoItems, tree.FileVersion)
                End If
            End If
            ' After this line, IsConnected is True exactly when one of the two device cases
            ' matched this message.
            _isConnected = (_isAgdmConnected Or _isAgTouch3Connected)

            If IsConnected Then
                ' The order of the checks below fixes the order of the sensor list: Multi,
                ' IonChamber, DoseDiode, mA, DAPChamber, DLPChamber, DAPCheckPlus, Dynalyzer,
                ' Light.
                Dim newSensorInfos = New List(Of DeviceDashboardSensorViewModel)

                If (infoItems.Items(ItemTypes.SensorIsPresent, Sensors.Multi).Any()) Then
                    newSensorInfos.Add(New DeviceDashboardSensorViewModel(MessengerInstance, infoItems, Sensors.Multi))
                End If

                If (infoItems.Items(ItemTypes.SensorIsPresent, Sensors.IonChamber).Any()) Then
                    newSensorInfos.Add(New DeviceDashboardSensorViewModel(MessengerInstance, infoItems, Sensors.IonChamber))
                End If

                If (infoItems.Items(ItemTypes.SensorIsPresent, Sensors.DoseDiode).Any()) Then
                    newSensorInfos.Add(New DeviceDashboardSensorViewModel(MessengerInstance, infoItems, Sensors.DoseDiode))
                End If

                If (infoItems.Items(ItemTypes.SensorIsPresent, Sensors.mA).Any()) Then
                    newSensorInfos.Add(New DeviceDashboardSensorViewModel(MessengerInstance, infoItems, Sensors.mA))
                End If

                If (infoItems.Items(ItemTypes.SensorIsPresent, Sensors.DAPChamber).Any()) Then
                    newSensorInfos.Add(New DeviceDashboardSensorViewModel(MessengerInstance, infoItems, Sensors.DAPChamber))
                End If

                If (infoItems.Items(ItemTypes.SensorIsPresent, Sensors.DLPChamber).Any()) Then
                    newSensorInfos.Add(New DeviceDashboardSensorViewModel(MessengerInstance, infoItems, Sensors.DLPChamber))
                End If

                If (infoItems.Items(ItemTypes.SensorIsPresent, Sensors.DAPCheckPlus).Any()) Then
                    newSensorInfos.Add(New DeviceDashboardSensorViewModel(MessengerInstance, infoItems, Sensors.DAPCheckPlus))
                End If

                If (infoItems.Items(ItemTypes.SensorIsPresent, Sensors.Dynalyzer).Any()) Then
                    newSensorInfos.Add(New DeviceDashboardSensorViewModel(MessengerInstance, infoItems, Sensors.Dynalyzer))
                End If

                If (infoItems.Items(ItemTypes.SensorIsPresent, Sensors.Light).Any()) Then
                    newSensorInfos.Add(New DeviceDashboardSensorViewModel(MessengerInstance, infoItems, Sensors.Light))
                End If

                ' The old sensor view models are cleaned up only after the new ones exist. If no
                ' sensor is present, an empty list is still assigned, so IsCurrentSensorInfosEmpty
                ' becomes True.
                CleanupCurrentSensorInfos()
                CurrentSensorInfos = newSensorInfos
            Else
                ' Unlike ShowAsOffline, this path sends no close-dialog message. It only drops the
                ' view models and relies on the notifications below.
                CleanupCurrentSensorInfos()
                CleanupCurrentDeviceInfos()
            End If

            ' Raised only after all fields and view models are in their final state, so bindings
            ' never see a half-updated dashboard.
            RaisePropertyChanged(NameOf(IsAgdmConnected))
            RaisePropertyChanged(NameOf(IsAgTouch3Connected))
            RaisePropertyChanged(NameOf(IsConnected))

            CopyInfosToClipboardCommand.RaiseCanExecuteChanged()
        End Sub

        ''' <summary>
        ''' Requires a SensorID item at all, then the exact, case-sensitive type "PC", a connection
        ''' label matching USB, and a SensorID entry for the Digitizer sensor.
        ''' </summary>
        Private Shared Function IsAgdmViaUsb(ByVal typeValue As ValueOfString, ByVal connectionValue As ValueOfString, ByVal infoItems As MeasurementItemCollection) As Boolean
            If Not infoItems.Contains(Of String)(ItemTypes.SensorID) Then
                Return False
            End If

            Return typeValue.Data.Equals("PC") AndAlso ConnectionInterfaceType.USB.MatchesLabel(connectionValue.Data) AndAlso infoItems.Items(ItemTypes.SensorID, Sensors.Digitizer).Any()
        End Function

        ''' <summary>
        ''' The type must equal "T3" exactly, and the connection label must match the Wi-Fi access
        ''' point interface. No sensor ID is checked.
        ''' </summary>
        Private Shared Function IsAgTouch3ViaWifi(ByVal typeValue As ValueOfString, ByVal connectionValue As ValueOfString) As Boolean
            Return typeValue.Data.Equals("T3") AndAlso ConnectionInterfaceType.WifiAccessPoint.MatchesLabel(connectionValue.Data)
        End Function

    End Class

End Namespace
