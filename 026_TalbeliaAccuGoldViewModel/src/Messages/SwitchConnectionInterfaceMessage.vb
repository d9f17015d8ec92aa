' Plain object message requesting a switch to the ConnectionInterfaceType it carries, fixed at
' construction.
Namespace Messages
Public Class SwitchConnectionInterfaceMessage : Inherits Object
    Public ReadOnly Property ConnectionInterface As ConnectionInterfaceType

    Public Sub New(connectionInterface As ConnectionInterfaceType)
        Me.ConnectionInterface = connectionInterface
    End Sub

End Class
End Namespace
