' Gives the dependency system a new WindowsTcpClient on every Create call, through either the
' typed or the untyped interface, and reports ISpeakTcp as the type it builds.
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Klondike
Friend Class TcpClientFactory
    Implements IAmADependencyFactory(Of ISpeakTcp)
    Private Function Create() As ISpeakTcp Implements IAmADependencyFactory(Of ISpeakTcp).Create
        Return New WindowsTcpClient
    End Function

    Private Function CreateDefault() As Object Implements IAmADependencyFactory.Create
        Return Create()
    End Function

    Public Function GetGenericType() As Type Implements IAmADependencyFactory.GetGenericType
        Return GetType(ISpeakTcp)
    End Function
End Class
End Namespace
