' Describes the simulator connection with the Replay interface and the manual stack.
' ConnectionTypeDefinitions creates two instances of it, one for the replay entry and one for the
' reanalyze entry.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace ViewModels.Device.Connection

    ''' <summary>
    ''' No constructor is declared, so Visual Basic supplies a public parameterless one, unlike the
    ''' Friend constructors on the sibling types.
    ''' </summary>
    Public Class UsbSimulatorYukonManualConnectionType
        Implements IAmAConnectionType

        Public ReadOnly Property Name As String Implements IAmAConnectionType.Name
            Get
                Return My.Resources.ViewModelResources.ConnectionType_UsbSimulatorLegacy_Title
            End Get
        End Property

        Public ReadOnly Property Legend As String Implements IAmAConnectionType.Legend
            Get
                Return My.Resources.ViewModelResources.ConnectionType_UsbSimulatorLegacy_Legend
            End Get
        End Property

        Public ReadOnly Property ConnectionInterface As ConnectionInterfaceType Implements IAmAConnectionType.ConnectionInterface
            Get
                ' Even the reanalyze instance reports Replay, so its selection message resolves to
                ' the replay manual instance.
                Return ConnectionInterfaceType.Replay
            End Get
        End Property

        Public ReadOnly Property ConnectionStack As ConnectionMeasurementStack Implements IAmAConnectionType.ConnectionStack
            Get
                Return ConnectionMeasurementStack.ManualMode
            End Get
        End Property

        Public Sub NotifyAboutSelection() Implements IAmAConnectionType.NotifyAboutSelection
            ' DeviceSwitchViewModel resolves this pair through ConnectionTypeDefinitions before
            ' applying it.
            Messenger.Default.Send(Of SwitchConnectionTypeMessage)(New SwitchConnectionTypeMessage(ConnectionInterface, ConnectionStack))
        End Sub

    End Class

End Namespace
