' Closes the transporter directly; unlike the other commands here, it sends no request and parses
' no reply.
Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class CloseConnection
    Inherits CommandBase
    Implements ICloseTheConnection

    Public Sub New(ByVal commandTransporter As ITransportCommands)
        MyBase.New(commandTransporter)
    End Sub

    Public Sub Execute() Implements ICloseTheConnection.Execute
        CommandTransporter.Close()
    End Sub
End Class
