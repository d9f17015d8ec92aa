' Describes the manual-mode USB serial connection option, taking its display text from view-model
' resources and fixing its interface and stack pair. On selection, NotifyAboutSelection broadcasts
' that pair over the default MVVM Light messenger so that listeners can switch the device
' connection.
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Yukon.YukonClient.Contracts
Imports ViewModelResources = Talbelia.AccuGold.ViewModel.My.Resources.ViewModelResources
Imports GalaSoft.MvvmLight.Messaging

Namespace ViewModels.Device.Connection
    Public Class UsbSerialYukonManualConnectionType
        Implements IAmAConnectionType

        ''' <inheritdoc />
        Public ReadOnly Property Legend As String Implements IAmAConnectionType.Legend
            Get
                Return ViewModelResources.ConnectionType_UsbSerialManual_Legend
            End Get
        End Property

        ''' <inheritdoc />
        Public ReadOnly Property Name As String Implements IAmAConnectionType.Name
            Get
                Return ViewModelResources.ConnectionType_UsbSerial_Title
            End Get
        End Property

        ''' <inheritdoc />
        Public ReadOnly Property ConnectionInterface As ConnectionInterfaceType Implements IAmAConnectionType.ConnectionInterface
            Get
                Return ConnectionInterfaceType.USBSerial
            End Get
        End Property

        ''' <inheritdoc />
        Public ReadOnly Property ConnectionStack As ConnectionMeasurementStack Implements IAmAConnectionType.ConnectionStack
            Get
                Return ConnectionMeasurementStack.ManualMode
            End Get
        End Property

        ''' <summary>
        ''' The Friend constructor limits creation to this assembly, and since the instance holds no
        ''' state, all instances behave alike.
        ''' </summary>
        Friend Sub New()
        End Sub

        ''' <inheritdoc />
        Public Sub NotifyAboutSelection() Implements IAmAConnectionType.NotifyAboutSelection
            ' The message carries this class's own ConnectionInterface and ConnectionStack values,
            ' which are always USBSerial and ManualMode.
            Messenger.Default.Send(New SwitchConnectionTypeMessage(ConnectionInterface, ConnectionStack))
        End Sub
    End Class
End Namespace
