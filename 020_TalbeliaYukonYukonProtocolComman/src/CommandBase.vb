' Holds the transporter that each command sends through. It is set once by the constructor and
' exposed read-only to subclasses and the assembly.
Imports Talbelia.Yukon.YukonProtocol.Contracts

Public MustInherit Class CommandBase
    Implements IExecuteACommand

    Private _CommandTransporter As ITransportCommands

    Protected Friend ReadOnly Property CommandTransporter As ITransportCommands
        Get
            Return _CommandTransporter
        End Get
    End Property

    Protected Sub New(ByVal commandTransporter As ITransportCommands)

        _CommandTransporter = commandTransporter
    End Sub

End Class
