' Describes the USB connection with the preset stack. ConnectionTypeDefinitions makes it the USB
' interface default, the fallback for unknown interfaces, and part of the starting offer.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Connection

Namespace ViewModels.Device.Connection

    Public Class UsbYukonProfileConnectionType
        Implements IAmAConnectionType

        Public ReadOnly Property Legend As String Implements IAmAConnectionType.Legend
            Get
                Return My.Resources.ViewModelResources.ConnectionType_UsbProfile_Legend
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IAmAConnectionType.Name
            Get
                ' It shares its title resource with UsbLegacyConnectionType, so only the legend
                ' tells the two apart in a list.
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
                ' The pair (USB, PresetMode) maps back to this same instance, so after its own
                ' selection message the identity check in ApplyConnection returns early.
                Return ConnectionMeasurementStack.PresetMode
            End Get
        End Property

#Region ".ctor"
        Friend Sub New()
        End Sub
#End Region

        Public Sub NotifyAboutSelection() Implements IAmAConnectionType.NotifyAboutSelection
            ' The message goes out on the default messenger and is handled by
            ' DeviceSwitchViewModel.
            Messenger.Default.Send(Of SwitchConnectionTypeMessage)(New SwitchConnectionTypeMessage(ConnectionInterface, ConnectionStack))
        End Sub
    End Class

End Namespace
