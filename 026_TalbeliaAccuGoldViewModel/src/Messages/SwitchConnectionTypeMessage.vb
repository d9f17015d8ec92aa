' Requests a connection switch described by an interface type and a measurement stack; unlike
' SwitchConnectionInterfaceMessage it carries the stack too, and both are read-only.
Namespace Messages
Public Class SwitchConnectionTypeMessage : Inherits Object

    Public ReadOnly Property ConnectionInterface As ConnectionInterfaceType
    Public ReadOnly Property ConnectionStack As ConnectionMeasurementStack

    Public Sub New(connectionInterface As ConnectionInterfaceType, connectionStack As ConnectionMeasurementStack)
        Me.ConnectionInterface = connectionInterface
        Me.ConnectionStack = connectionStack
    End Sub

End Class
End Namespace
