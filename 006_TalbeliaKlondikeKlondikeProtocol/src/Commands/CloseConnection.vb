' Closes the connection by passing Execute straight to the shared command transporter, without
' reading or parsing any reply.
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
Public Class CloseConnection
    Inherits CommandBase
    Implements ICloseTheConnection

    Public Sub New(commandTransporter As ITransportCommands)
        MyBase.New(commandTransporter)
    End Sub

    Public Sub Execute() Implements ICloseTheConnection.Execute
        CommandTransporter.Close()
    End Sub

End Class
End Namespace
