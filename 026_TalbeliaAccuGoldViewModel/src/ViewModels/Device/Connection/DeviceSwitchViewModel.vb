' Backs the device connection switcher: it exposes the offered connections and the selected one,
' and keeps both in step with messenger traffic. Feature toggles at construction, and the switch
' commands later, widen the offer through ConnectionTypeDefinitions.Add. A user pick goes through
' the SelectedDeviceConnection setter, which makes the chosen connection broadcast its interface
' and stack, while the switch commands broadcast an interface only. Both messages come back to the
' handlers here, which resolve them to a shared connection instance and apply it without
' broadcasting again.
Imports System.Collections.ObjectModel
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation

Namespace ViewModels.Device.Connection

    Public Class DeviceSwitchViewModel
        Inherits ViewModelBase

        Private ReadOnly _settingsWrapper As SettingsWrapper
        Private ReadOnly _featureToggles As IFeatureToggles
        Private ReadOnly _deviceConnections As ConnectionTypeDefinitions

        ''' <summary>
        ''' Gates the three switch commands and starts as True.
        ''' </summary>
        Private _canSwitchConnection As Boolean
        ''' <summary>
        ''' Stays Nothing until the first assignment or applied message, and is compared by
        ''' reference with the shared instances from ConnectionTypeDefinitions.
        ''' </summary>
        Private _selectedDeviceConnection As IAmAConnectionType

        Public ReadOnly Property DeviceConnections As ReadOnlyCollection(Of IAmAConnectionType)
            Get
                Return _deviceConnections.AvailableConnections
            End Get
        End Property

        Public Property SelectedDeviceConnection As IAmAConnectionType
            Get
                Return _selectedDeviceConnection
            End Get
            Set(value As IAmAConnectionType)
                ' A Nothing value is ignored, so a binding can never clear the selection.
                If value Is Nothing Then
                    Return
                End If

                ' The first assignment only stores and announces the value without calling
                ' NotifyAboutSelection, so the initial pick sends no switch message.
                If _selectedDeviceConnection Is Nothing Then
                    _selectedDeviceConnection = value
                    RaisePropertyChanged(NameOf(SelectedDeviceConnection))
                    Return
                End If

                ' The comparison is by reference, so re-selecting the current instance does
                ' nothing. PropertyChanged is raised before the broadcast so that listeners see
                ' the new value first.
                If value IsNot _selectedDeviceConnection Then
                    _selectedDeviceConnection = value
                    RaisePropertyChanged(NameOf(SelectedDeviceConnection))
                    _selectedDeviceConnection.NotifyAboutSelection()
                End If
            End Set
        End Property

        Public Property CanSwitchConnection As Boolean
            Get
                Return _canSwitchConnection
            End Get
            Set(value As Boolean)
                _canSwitchConnection = value
                RaisePropertyChanged(NameOf(CanSwitchConnection))
            End Set
        End Property

        Public ReadOnly Property SwitchToLocalKlondikeConnectionCommand As RelayCommand
        Public ReadOnly Property SwitchToUsbKlondikeConnectionCommand As RelayCommand
        Public ReadOnly Property SwitchToUsbSimulatorConnectionCommand As RelayCommand
        Public ReadOnly Property OpenConnectionMenuCommand As RelayCommand

        ''' <summary>
        ''' Handlers are registered before the toggles run. Add skips duplicates, so the USB profile
        ''' toggle changes nothing, because that connection is already in the starting list.
        ''' </summary>
        Public Sub New(settingsWrapper As SettingsWrapper, featureToggles As IFeatureToggles, connectionTypes As ConnectionTypeDefinitions)
            _settingsWrapper = settingsWrapper
            _featureToggles = featureToggles

            _deviceConnections = connectionTypes
            _selectedDeviceConnection = Nothing

            _canSwitchConnection = True
            SwitchToLocalKlondikeConnectionCommand = New RelayCommand(AddressOf OnSwitchToLocalKlondikeConnection, AddressOf CanExecuteOnSwitchConnection)
            SwitchToUsbKlondikeConnectionCommand = New RelayCommand(AddressOf OnSwitchToUsbKlondikeConnection, AddressOf CanExecuteOnSwitchConnection)
            SwitchToUsbSimulatorConnectionCommand = New RelayCommand(AddressOf OnSwitchToUsbSimulatorConnection, AddressOf CanExecuteOnSwitchConnection)
            OpenConnectionMenuCommand = New RelayCommand(AddressOf OnOpenConnectionMenuCommand)

            MessengerInstance.Register(Of DeviceConnectionStateChangedMessage)(Me, AddressOf OnDeviceConnectionStateChanged)
            MessengerInstance.Register(Of SwitchConnectionTypeMessage)(Me, AddressOf OnSwitchConnectionTypeMessage)
            MessengerInstance.Register(Of SwitchConnectionInterfaceMessage)(Me, AddressOf OnSwitchConnectionInterfaceMessage)
            ' These toggles decide the offer at startup, and the matching switch commands can add
            ' the same entries later.
            If _featureToggles.IsLocalKlondikeConnectionFeatureEnabled Then
                _deviceConnections.Add(_deviceConnections.ApiKlondikeConnection.GetType)
            End If
            If _featureToggles.IsUsbKlondikeConnectionFeatureEnabled Then
                _deviceConnections.Add(_deviceConnections.UsbYukonProfileConnection.GetType)
            End If
            If _featureToggles.IsUsbSimulatorConnectionFeatureEnabled Then
                _deviceConnections.Add(_deviceConnections.UsbSimulatorYukonManualReplayConnection.GetType)
                _deviceConnections.Add(_deviceConnections.UsbSimulatorYukonProfileReplayConnection.GetType)
            End If
        End Sub

        Private Sub OnOpenConnectionMenuCommand()
            MessengerInstance.Send(Of ShowConnectionManagementMenuMessage)(New ShowConnectionManagementMenuMessage)
        End Sub

        ''' <summary>
        ''' All three switch commands share this check, so setting CanSwitchConnection to False
        ''' disables all of them together.
        ''' </summary>
        Private Function CanExecuteOnSwitchConnection()
            Return CanSwitchConnection
        End Function

        Private Sub OnSwitchToLocalKlondikeConnection()
            Dim localKlondike = _deviceConnections.ApiKlondikeConnection
            ' Add runs before the DeviceConnections change so the re-read list contains the entry.
            ' The message then reaches OnSwitchConnectionInterfaceMessage, which applies the API
            ' default.
            _deviceConnections.Add(localKlondike.GetType)
            RaisePropertyChanged(NameOf(DeviceConnections))
            MessengerInstance.Send(Of SwitchConnectionInterfaceMessage)(New SwitchConnectionInterfaceMessage(localKlondike.ConnectionInterface))
        End Sub

        Private Sub OnSwitchToUsbKlondikeConnection()
            Dim usbKlondike = _deviceConnections.UsbYukonProfileConnection
            _deviceConnections.Add(usbKlondike.GetType)
            RaisePropertyChanged(NameOf(DeviceConnections))
            MessengerInstance.Send(Of SwitchConnectionInterfaceMessage)(New SwitchConnectionInterfaceMessage(usbKlondike.ConnectionInterface))
        End Sub

        Private Sub OnSwitchToUsbSimulatorConnection()
            Dim usbReplay = _deviceConnections.UsbSimulatorYukonProfileReplayConnection
            _deviceConnections.Add(usbReplay.GetType)
            _deviceConnections.Add(_deviceConnections.UsbSimulatorYukonProfileReanalyzeConnection.GetType)
            RaisePropertyChanged(NameOf(DeviceConnections))
            MessengerInstance.Send(Of SwitchConnectionInterfaceMessage)(New SwitchConnectionInterfaceMessage(usbReplay.ConnectionInterface))
        End Sub

        Private Sub OnDeviceConnectionStateChanged(msg As DeviceConnectionStateChangedMessage)
        End Sub

        Private Sub OnSwitchConnectionTypeMessage(msg As SwitchConnectionTypeMessage)
            ' A pair that is not in the table yields the interface default, so the applied
            ' connection can carry a different stack than the message did.
            Dim connection = _deviceConnections.GetConnectionByInterfaceAndStackCombination(msg.ConnectionInterface, msg.ConnectionStack)
            ApplyConnection(connection)
        End Sub
        Private Sub OnSwitchConnectionInterfaceMessage(msg As SwitchConnectionInterfaceMessage)
            Dim connection = _deviceConnections.GetDefaultConnectionForInterface(msg.ConnectionInterface)
            ApplyConnection(connection)
        End Sub

        ''' <summary>
        ''' Writes the field directly instead of using the setter, so NotifyAboutSelection is not
        ''' called again. The identity check ends the round trip when a selection's own message
        ''' comes back and resolves to the same instance.
        ''' </summary>
        Private Sub ApplyConnection(connection As IAmAConnectionType)
            If _selectedDeviceConnection Is connection Then
                Return
            End If
            ' Makes sure the applied connection's type is in the offer before bindings re-read the
            ' list.
            _deviceConnections.Add(connection.GetType)
            _selectedDeviceConnection = connection
            RaisePropertyChanged(NameOf(SelectedDeviceConnection))
            RaisePropertyChanged(NameOf(DeviceConnections))
        End Sub
    End Class

End Namespace
