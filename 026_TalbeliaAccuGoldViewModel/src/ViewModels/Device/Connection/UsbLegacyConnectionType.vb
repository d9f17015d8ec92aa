' Describes a USB connection option with the manual measurement stack. It shows localized name and
' legend texts and broadcasts its interface and stack when it is chosen.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace ViewModels.Device.Connection

    Public Class UsbLegacyConnectionType
        Implements IAmAConnectionType

        Public ReadOnly Property Legend As String Implements IAmAConnectionType.Legend
            Get
                Return My.Resources.ViewModelResources.ConnectionType_Usb_Legend
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IAmAConnectionType.Name
            Get
                Return My.Resources.ViewModelResources.ConnectionType_Usb_Title
            End Get
        End Property

        Public ReadOnly Property ConnectionInterface As ConnectionInterfaceType Implements IAmAConnectionType.ConnectionInterface
            Get
                Return ConnectionInterfaceType.USB
            End Get
        End Property

        Public ReadOnly Property ConnectionStack As ConnectionMeasurementStack Implements IAmAConnectionType.ConnectionStack
            Get
                ' ConnectionTypeDefinitions holds no instance of this class, and a (USB,
                ' ManualMode) message resolves there to UsbYukonManualConnection, not to this
                ' object.
                Return ConnectionMeasurementStack.ManualMode
            End Get
        End Property

        Friend Sub New()
        End Sub

        Public Sub NotifyAboutSelection() Implements IAmAConnectionType.NotifyAboutSelection
            ' DeviceSwitchViewModel handles this message and, through ApplyConnection, selects the
            ' resolved instance.
            Messenger.Default.Send(Of SwitchConnectionTypeMessage)(New SwitchConnectionTypeMessage(ConnectionInterface, ConnectionStack))
        End Sub

    End Class

End Namespace
