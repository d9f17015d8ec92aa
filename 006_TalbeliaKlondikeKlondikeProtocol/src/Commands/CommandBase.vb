' Root of the command classes: it keeps the transporter given at construction and exposes it
' read-only to subclasses and the assembly, so commands built together share one connection.
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
Public MustInherit Class CommandBase
    Implements IExecuteACommand

    Private _CommandTransporter As ITransportCommands
    Protected Sub New(commandTransporter As ITransportCommands)
        _CommandTransporter = commandTransporter
    End Sub

    Protected Friend ReadOnly Property CommandTransporter As ITransportCommands
        Get
            Return _CommandTransporter
        End Get
    End Property

End Class
End Namespace
