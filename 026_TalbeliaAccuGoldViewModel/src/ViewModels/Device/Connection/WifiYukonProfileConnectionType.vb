' Describes the Wi-Fi access point connection option that uses the preset measurement stack, with
' its display text drawn from view-model resources. When chosen, NotifyAboutSelection sends the
' interface and stack pair on the default MVVM Light messenger so that registered listeners can
' switch the connection.
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Yukon.YukonClient.Contracts
Imports ViewModelResources = Talbelia.AccuGold.ViewModel.My.Resources.ViewModelResources
Imports GalaSoft.MvvmLight.Messaging

Namespace ViewModels.Device.Connection
    ''' <summary>
    ''' No constructor is declared, so Visual Basic supplies a public parameterless one, and code
    ''' outside this assembly can create this type.
    ''' </summary>
    Public Class WifiYukonProfileConnectionType
        Implements IAmAConnectionType

        ''' <inheritdoc />
        Public ReadOnly Property Legend As String Implements IAmAConnectionType.Legend
            Get
                Return ViewModelResources.ConnectionType_WifiYukonProfile_Legend
            End Get
        End Property

        ''' <inheritdoc />
        Public ReadOnly Property Name As String Implements IAmAConnectionType.Name
            Get
                Return ViewModelResources.ConnectionType_Wifi_Title
            End Get
        End Property

        ''' <inheritdoc />
        Public ReadOnly Property ConnectionInterface As ConnectionInterfaceType Implements IAmAConnectionType.ConnectionInterface
            Get
                Return ConnectionInterfaceType.WifiAccessPoint
            End Get
        End Property

        ''' <inheritdoc />
        Public ReadOnly Property ConnectionStack As ConnectionMeasurementStack Implements IAmAConnectionType.ConnectionStack
            Get
                ' PresetMode sets this option apart from the two USB options, which both report
                ' ManualMode.
                Return ConnectionMeasurementStack.PresetMode
            End Get
        End Property

        ''' <inheritdoc />
        Public Sub NotifyAboutSelection() Implements IAmAConnectionType.NotifyAboutSelection
            ' The message always carries WifiAccessPoint and PresetMode, read back from this
            ' class's own properties.
            Messenger.Default.Send(New SwitchConnectionTypeMessage(ConnectionInterface, ConnectionStack))
        End Sub
    End Class
End Namespace
