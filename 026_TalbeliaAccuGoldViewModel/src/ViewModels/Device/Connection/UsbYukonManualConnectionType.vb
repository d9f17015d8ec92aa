' Describes the manual-mode plain USB connection option, taking its legend and title from
' view-model resources and fixing its interface and stack pair. On selection, NotifyAboutSelection
' publishes that pair on the default MVVM Light messenger for whichever view models switch the
' connection.
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Yukon.YukonClient.Contracts
Imports ViewModelResources = Talbelia.AccuGold.ViewModel.My.Resources.ViewModelResources
Imports GalaSoft.MvvmLight.Messaging
Namespace ViewModels.Device.Connection
    Public Class UsbYukonManualConnectionType
        Implements IAmAConnectionType

        ''' <inheritdoc />
        Public ReadOnly Property Legend As String Implements IAmAConnectionType.Legend
            Get
                Return ViewModelResources.ConnectionType_UsbManual_Legend
            End Get
        End Property

        ''' <inheritdoc />
        Public ReadOnly Property Name As String Implements IAmAConnectionType.Name
            Get
                Return ViewModelResources.ConnectionType_Usb_Title
            End Get
        End Property

        ''' <inheritdoc />
        Public ReadOnly Property ConnectionInterface As ConnectionInterfaceType Implements IAmAConnectionType.ConnectionInterface
            Get
                ' The plain USB interface, which keeps this option apart from the USB serial
                ' option even though both use ManualMode.
                Return ConnectionInterfaceType.USB
            End Get
        End Property

        ''' <inheritdoc />
        Public ReadOnly Property ConnectionStack As ConnectionMeasurementStack Implements IAmAConnectionType.ConnectionStack
            Get
                Return ConnectionMeasurementStack.ManualMode
            End Get
        End Property

        ''' <summary>
        ''' Only code in this assembly can create instances, and each one holds no state.
        ''' </summary>
        Friend Sub New()
        End Sub

        ''' <inheritdoc />
        Public Sub NotifyAboutSelection() Implements IAmAConnectionType.NotifyAboutSelection
            ' Every instance sends USB with ManualMode, because the values come from this class's
            ' fixed properties.
            Messenger.Default.Send(New SwitchConnectionTypeMessage(ConnectionInterface, ConnectionStack))
        End Sub
    End Class
End Namespace
