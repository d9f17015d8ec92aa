' Provides a fixed connection option whose legend and title come from localized resources. It
' pairs the Wi-Fi access-point interface with the manual-mode measurement stack. When selected, it
' broadcasts both values through the default MVVM Light messenger, so receivers learn the choice
' without holding a reference to this object. The constructor is Friend, so only code in this
' assembly can create instances.
Imports Talbelia.AccuGold.ViewModel.Messages
Imports GalaSoft.MvvmLight.Messaging

Namespace ViewModels.Device.Connection
    Public Class WiFiKlondikeConnectionType
        Implements IAmAConnectionType

        Public ReadOnly Property Legend As String Implements IAmAConnectionType.Legend
            Get
                Return My.Resources.ViewModelResources.ConnectionType_RemoteKlondike_Legend
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IAmAConnectionType.Name
            Get
                Return My.Resources.ViewModelResources.ConnectionType_RemoteKlondike_Title
            End Get
        End Property

        Public ReadOnly Property ConnectionInterface As ConnectionInterfaceType Implements IAmAConnectionType.ConnectionInterface
            Get
                Return ConnectionInterfaceType.WifiAccessPoint
            End Get
        End Property

        Public ReadOnly Property ConnectionStack As ConnectionMeasurementStack Implements IAmAConnectionType.ConnectionStack
            Get
                Return ConnectionMeasurementStack.ManualMode
            End Get
        End Property

        Friend Sub New()
        End Sub

        Public Sub NotifyAboutSelection() Implements IAmAConnectionType.NotifyAboutSelection
            ' The message is built from the properties rather than literals, so it always matches
            ' what this type reports.
            Messenger.Default.Send(Of SwitchConnectionTypeMessage)(New SwitchConnectionTypeMessage(ConnectionInterface, ConnectionStack))
        End Sub
    End Class
End Namespace
