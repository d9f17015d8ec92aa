' Describes the API connection option for the connection list. It reports the API interface with
' the manual measurement stack, shows localized name and legend texts, and broadcasts that
' interface and stack pair when it is chosen.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace ViewModels.Device.Connection

    ''' <summary> API connection in manual mode. Instance should be protected from
    ''' the public. </summary>
    Public Class ApiKlondikeConnectionType
        Implements IAmAConnectionType

        Public ReadOnly Property Legend As String Implements IAmAConnectionType.Legend
            Get
                Return My.Resources.ViewModelResources.ConnectionType_LocalKlondike_Legend
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IAmAConnectionType.Name
            Get
                Return My.Resources.ViewModelResources.ConnectionType_LocalKlondike_Title
            End Get
        End Property

        Public ReadOnly Property ConnectionInterface As ConnectionInterfaceType Implements IAmAConnectionType.ConnectionInterface
            Get
                ' ConnectionTypeDefinitions maps both (API, ManualMode) and (API, PresetMode) to
                ' the single shared instance of this class, but the instance always reports
                ' ManualMode.
                Return ConnectionInterfaceType.API
            End Get
        End Property

        Public ReadOnly Property ConnectionStack As ConnectionMeasurementStack Implements IAmAConnectionType.ConnectionStack
            Get
                Return ConnectionMeasurementStack.ManualMode
            End Get
        End Property

        ''' <summary>
        ''' The Friend constructor keeps creation inside the assembly; ConnectionTypeDefinitions
        ''' owns the one instance that the rest of the code compares by reference.
        ''' </summary>
        Friend Sub New()
        End Sub

        Public Sub NotifyAboutSelection() Implements IAmAConnectionType.NotifyAboutSelection
            ' The message goes out on the default messenger, and DeviceSwitchViewModel resolves
            ' the pair back to a shared connection before applying it.
            Messenger.Default.Send(Of SwitchConnectionTypeMessage)(New SwitchConnectionTypeMessage(ConnectionInterface, ConnectionStack))
        End Sub
    End Class

End Namespace
