' Holds one shared instance of each connection type and answers lookups either by interface or by
' interface plus measurement stack. An unknown pair falls back to that interface's default, and an
' unknown interface falls back to the USB default. The constructor builds three fixed tables from
' the auto-property instances, which already exist because property initializers run before the
' constructor body. A fourth, growable list holds the connections currently offered. Add extends
' that list by type from the fixed catalogue, and AvailableConnections exposes it read-only.
Imports System.Collections.ObjectModel
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Connection

Namespace ViewModels.Device.Connection

    ''' <summary>
    ''' Collection of available connection types. Helps to get
    ''' specific connection for required combination.
    ''' </summary>
    Public NotInheritable Class ConnectionTypeDefinitions

        Private Shared ReadOnly _log As Logger = New Logger(GetType(ConnectionTypeDefinitions).FullName)

        ''' <summary>
        ''' The table is keyed by a value tuple, so lookups compare both enum values; USBSerial has
        ''' an entry only for ManualMode.
        ''' </summary>
        Private ReadOnly _defaultConnectionsForInterfaceStackCombinations As ReadOnlyDictionary(Of (ConnectionInterfaceType, ConnectionMeasurementStack), IAmAConnectionType)
        ''' <summary>
        ''' Holds one default per interface; the USB entry also serves as the fallback in
        ''' GetDefaultConnectionForInterface.
        ''' </summary>
        Private ReadOnly _defaultConnectionsForInterface As ReadOnlyDictionary(Of ConnectionInterfaceType, IAmAConnectionType)
        ''' <summary>
        ''' This is the catalogue Add draws from. A type that is not in this list is ignored by Add,
        ''' and UsbSimulatorYukonManualReanalyzeConnection is not in it.
        ''' </summary>
        Private ReadOnly _defaultConnectionsList As ReadOnlyCollection(Of IAmAConnectionType)
        ''' <summary>
        ''' This mutable list backs AvailableConnections, and only Add changes it.
        ''' </summary>
        Private ReadOnly _availableConnectionsList As List(Of IAmAConnectionType)

        Public ReadOnly Property WiFiYukonManualConnection As New WiFiYukonManualConnectionType

        Public ReadOnly Property WifiYukonProfileConnection As New WifiYukonProfileConnectionType

        Public ReadOnly Property ApiKlondikeConnection As New ApiKlondikeConnectionType

        Public ReadOnly Property UsbYukonProfileConnection As New UsbYukonProfileConnectionType

        ''' <summary> Only Manual Mode. Deserves to be deleted by the time </summary>
        Public ReadOnly Property UsbYukonManualConnection As New UsbYukonManualConnectionType

        Public ReadOnly Property UsbSimulatorYukonManualReplayConnection As New UsbSimulatorYukonManualConnectionType

        Public ReadOnly Property UsbSimulatorYukonProfileReplayConnection As New UsbSimulatorYukonProfileConnectionType

        ''' <summary>
        ''' This is a second instance of the type used by UsbSimulatorYukonManualReplayConnection,
        ''' and only reference identity tells the two apart; the same holds for the two profile
        ''' simulator instances.
        ''' </summary>
        Public ReadOnly Property UsbSimulatorYukonManualReanalyzeConnection As New UsbSimulatorYukonManualConnectionType

        Public ReadOnly Property UsbSimulatorYukonProfileReanalyzeConnection As New UsbSimulatorYukonProfileConnectionType

        Public ReadOnly Property UsbSerialYukonManualConnection As New UsbSerialYukonManualConnectionType

        Public ReadOnly Property AvailableConnections As ReadOnlyCollection(Of IAmAConnectionType)
            Get
                ' Each get returns a new wrapper, but the wrapper views the live list, so entries
                ' added later appear through it. Callers raise a DeviceConnections change after
                ' calling Add so that bindings re-read the list.
                Return New ReadOnlyCollection(Of IAmAConnectionType)(_availableConnectionsList)
            End Get
        End Property

        Public Sub New()
            _defaultConnectionsList = New ReadOnlyCollection(Of IAmAConnectionType)(
                                {ApiKlondikeConnection,
                                 UsbYukonProfileConnection,
                                 UsbYukonManualConnection,
                                 WiFiYukonManualConnection,
                                 WifiYukonProfileConnection,
                                 UsbSimulatorYukonProfileReplayConnection,
                                 UsbSimulatorYukonManualReplayConnection,
                                 UsbSimulatorYukonProfileReanalyzeConnection,
                                 UsbSerialYukonManualConnection})

            _defaultConnectionsForInterfaceStackCombinations = New ReadOnlyDictionary(Of (ConnectionInterfaceType, ConnectionMeasurementStack), IAmAConnectionType)(
                New Dictionary(Of (ConnectionInterfaceType, ConnectionMeasurementStack), IAmAConnectionType) From {
                    {(ConnectionInterfaceType.WifiAccessPoint, ConnectionMeasurementStack.ManualMode), WiFiYukonManualConnection},
                    {(ConnectionInterfaceType.WifiAccessPoint, ConnectionMeasurementStack.PresetMode), WifiYukonProfileConnection},
                    {(ConnectionInterfaceType.API, ConnectionMeasurementStack.ManualMode), ApiKlondikeConnection},
                    {(ConnectionInterfaceType.API, ConnectionMeasurementStack.PresetMode), ApiKlondikeConnection},
                    {(ConnectionInterfaceType.USB, ConnectionMeasurementStack.PresetMode), UsbYukonProfileConnection},
                    {(ConnectionInterfaceType.USB, ConnectionMeasurementStack.ManualMode), UsbYukonManualConnection},
                    {(ConnectionInterfaceType.Replay, ConnectionMeasurementStack.PresetMode), UsbSimulatorYukonProfileReplayConnection},
                    {(ConnectionInterfaceType.Replay, ConnectionMeasurementStack.ManualMode), UsbSimulatorYukonManualReplayConnection},
                    {(ConnectionInterfaceType.Reanalyze, ConnectionMeasurementStack.PresetMode), UsbSimulatorYukonProfileReanalyzeConnection},
                    {(ConnectionInterfaceType.Reanalyze, ConnectionMeasurementStack.ManualMode), UsbSimulatorYukonManualReanalyzeConnection},
                    {(ConnectionInterfaceType.USBSerial, ConnectionMeasurementStack.ManualMode), UsbSerialYukonManualConnection}
                }
            )

            _defaultConnectionsForInterface = New ReadOnlyDictionary(Of ConnectionInterfaceType, IAmAConnectionType)(
                New Dictionary(Of ConnectionInterfaceType, IAmAConnectionType) From {
                    {ConnectionInterfaceType.USB, UsbYukonProfileConnection},
                    {ConnectionInterfaceType.WifiAccessPoint, WifiYukonProfileConnection},
                    {ConnectionInterfaceType.API, ApiKlondikeConnection},
                    {ConnectionInterfaceType.Replay, UsbSimulatorYukonProfileReplayConnection},
                    {ConnectionInterfaceType.Reanalyze, UsbSimulatorYukonProfileReanalyzeConnection},
                    {ConnectionInterfaceType.USBSerial, UsbSerialYukonManualConnection}
                }
            )

            ' The starting offer is the four USB and WiFi device connections in this order; Add
            ' appends after them.
            _availableConnectionsList = New List(Of IAmAConnectionType)(
                                {UsbYukonManualConnection,
                                 UsbYukonProfileConnection,
                                 WiFiYukonManualConnection,
                                 WifiYukonProfileConnection})
        End Sub

        Public Function HasInterfaceSupportForStack(interfaceType As ConnectionInterfaceType, measurementStack As ConnectionMeasurementStack) As Boolean
            ' Returns True only for the eleven pairs in the table; for example, (USBSerial,
            ' PresetMode) gives False.
            Return _defaultConnectionsForInterfaceStackCombinations.ContainsKey((interfaceType, measurementStack))
        End Function

        Public Function GetConnectionByInterfaceAndStackCombination(interfaceType As ConnectionInterfaceType, measurementStack As ConnectionMeasurementStack) As IAmAConnectionType
            ' For an unknown pair the method logs and uses the interface default. For example,
            ' (USBSerial, PresetMode) yields UsbSerialYukonManualConnection, so the result's
            ' ConnectionStack can differ from the stack that was asked for.
            If Not _defaultConnectionsForInterfaceStackCombinations.ContainsKey((interfaceType, measurementStack)) Then
                _log.Warn($"Unsupported connection interface and measurement stack: {interfaceType} - {measurementStack}")
                Dim connection = GetDefaultConnectionForInterface(interfaceType)
                _log.Info($"Using fallback for {connection.ConnectionInterface}: {connection.ConnectionStack}")
                Return connection
            End If
            Return _defaultConnectionsForInterfaceStackCombinations((interfaceType, measurementStack))
        End Function

        Public Function GetDefaultConnectionForInterface(interfaceType As ConnectionInterfaceType) As IAmAConnectionType
            ' Any interface outside the six keyed ones falls back to UsbYukonProfileConnection.
            ' The constructor always adds a USB key, so this indexer finds it.
            If Not _defaultConnectionsForInterface.ContainsKey(interfaceType) Then
                _log.Warn($"Unsupported connection interface: {interfaceType}")
                Dim connection = _defaultConnectionsForInterface(ConnectionInterfaceType.USB)
                _log.Info($"Using {connection.ConnectionInterface} and {connection.ConnectionStack} as fallback")
                Return connection
            End If
            Return _defaultConnectionsForInterface(interfaceType)
        End Function

        ''' <summary>
        ''' The stack is derived from the interface default; for example, WifiAccessPoint gives
        ''' PresetMode and USBSerial gives ManualMode.
        ''' </summary>
        Public Function GetDefaultMeasurementStackForInterface(interfaceType As ConnectionInterfaceType) As ConnectionMeasurementStack
            Return GetDefaultConnectionForInterface(interfaceType).ConnectionStack
        End Function

        ''' <summary>
        ''' Adds by runtime type, not by instance. The method returns without change if a connection
        ''' of that type is already offered or if the catalogue has no entry of that type.
        ''' </summary>
        Public Sub Add(type As Type)
            If _availableConnectionsList.Any(Function(x) x.GetType.Equals(type)) _
                OrElse Not _defaultConnectionsList.Any(Function(x) x.GetType.Equals(type)) Then
                Return
            End If
            ' First takes the earliest catalogue entry of the type, so the profile simulator type
            ' adds the Replay instance. A later call with the Reanalyze instance's type then
            ' returns early, because that type is already offered.
            _availableConnectionsList.Add(_defaultConnectionsList.First(Function(x) x.GetType.Equals(type)))
        End Sub

    End Class

End Namespace
