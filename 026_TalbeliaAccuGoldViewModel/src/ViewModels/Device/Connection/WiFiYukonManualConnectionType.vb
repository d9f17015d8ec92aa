' Describes the WiFi access-point connection with the manual stack. It belongs to the starting
' offer in ConnectionTypeDefinitions and broadcasts its interface and stack when it is chosen.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace ViewModels.Device.Connection

    ''' <summary> WiFi connection in manual mode. Instance should be protected from
    ''' the public. </summary>
    Public Class WiFiYukonManualConnectionType
        Implements IAmAConnectionType

        Public ReadOnly Property Legend As String Implements IAmAConnectionType.Legend
            Get
                Return My.Resources.ViewModelResources.ConnectionType_WifiYukonManual_Legend
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IAmAConnectionType.Name
            Get
                Return My.Resources.ViewModelResources.ConnectionType_Wifi_Title
            End Get
        End Property

        Public ReadOnly Property ConnectionInterface As ConnectionInterfaceType Implements IAmAConnectionType.ConnectionInterface
            Get
                ' (WifiAccessPoint, ManualMode) maps back to this instance, but a WiFi request
                ' that gives no stack yields WifiYukonProfileConnection instead.
                Return ConnectionInterfaceType.WifiAccessPoint
            End Get
        End Property

        Public ReadOnly Property ConnectionStack As ConnectionMeasurementStack Implements IAmAConnectionType.ConnectionStack
            Get
                Return ConnectionMeasurementStack.ManualMode
            End Get
        End Property

        ''' <summary>
        ''' The Friend constructor keeps creation inside the assembly; ConnectionTypeDefinitions
        ''' owns the shared instance that selection compares by reference.
        ''' </summary>
        Friend Sub New()
        End Sub

        Public Sub NotifyAboutSelection() Implements IAmAConnectionType.NotifyAboutSelection
            ' DeviceSwitchViewModel resolves this pair and applies the result without sending the
            ' message again.
            Messenger.Default.Send(Of SwitchConnectionTypeMessage)(New SwitchConnectionTypeMessage(ConnectionInterface, ConnectionStack))
        End Sub
    End Class

End Namespace
