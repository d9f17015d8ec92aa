' Describes the simulator connection with the Replay interface and the preset stack.
' ConnectionTypeDefinitions holds two instances of it, one serving replay and one serving
' reanalyze, and uses the replay one as the Replay interface default.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace ViewModels.Device.Connection

    ''' <summary>
    ''' UsbSimulator Preset Connection
    ''' </summary>
    Public Class UsbSimulatorYukonProfileConnectionType
        Implements IAmAConnectionType

        Public ReadOnly Property Name As String Implements IAmAConnectionType.Name
            Get
                Return My.Resources.ViewModelResources.ConnectionType_UsbSimulatorKlondike_Title
            End Get
        End Property

        Public ReadOnly Property Legend As String Implements IAmAConnectionType.Legend
            Get
                Return My.Resources.ViewModelResources.ConnectionType_UsbSimulatorKlondike_Legend
            End Get
        End Property

        Public ReadOnly Property ConnectionInterface As ConnectionInterfaceType Implements IAmAConnectionType.ConnectionInterface
            Get
                ' Both instances report Replay, so a selection message from the reanalyze instance
                ' maps to (Replay, PresetMode) and resolves to the replay instance.
                Return ConnectionInterfaceType.Replay
            End Get
        End Property

        Public ReadOnly Property ConnectionStack As ConnectionMeasurementStack Implements IAmAConnectionType.ConnectionStack
            Get
                Return ConnectionMeasurementStack.PresetMode
            End Get
        End Property

        ''' <summary>
        ''' The Friend constructor keeps creation inside the assembly, where
        ''' ConnectionTypeDefinitions creates the shared instances.
        ''' </summary>
        Friend Sub New()
        End Sub

        Public Sub NotifyAboutSelection() Implements IAmAConnectionType.NotifyAboutSelection
            ' DeviceSwitchViewModel receives this message and applies the connection that the pair
            ' resolves to.
            Messenger.Default.Send(Of SwitchConnectionTypeMessage)(New SwitchConnectionTypeMessage(ConnectionInterface, ConnectionStack))
        End Sub
    End Class
End Namespace
