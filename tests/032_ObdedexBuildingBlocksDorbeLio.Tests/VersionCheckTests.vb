Imports System.Net
Imports System.Net.Sockets
Imports DorbeLioUpdateServer
Imports Xunit

Public Class VersionCheckTests

    Private Const DocumentId As String = "4094475"

    ''' <summary>
    ''' Binding to port 0 lets the system pick a free loopback port; the port is read and the
    ''' listener is stopped so the server can take it.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    Private Shared Function StartServer() As UpdateServer
        ' The server knows only DocumentId, at version 9.1.0.0.
        Dim server As New UpdateServer(FreePort(), New Dictionary(Of String, Version) From {{DocumentId, New Version(9, 1, 0, 0)}})
        server.Start()
        Return server
    End Function

    <Fact>
    Public Sub UpdateCheckIsOfflineWhenTheServerIsDown()
        ' The address outlives the server: once Using has disposed it, nothing answers there, and
        ' IsOnline reports Offline.
        Dim address As Uri
        Using server = StartServer()
            address = server.Address
        End Using
        Using check As New VersionCheck(DocumentId)
            check.Connector = New HttpConnector(address)

            Assert.Equal(OnlineStates.Offline, check.IsOnline())
        End Using
    End Sub

    <Fact>
    Public Sub UnknownDocumentAndServerErrorAreReported()
        Using server = StartServer()
            ' The server's table has no entry for "other".
            Using check As New VersionCheck("other")
                check.Connector = New HttpConnector(server.Address)
                Assert.Throws(Of DocumentIdNotFoundException)(Function() check.GetLatestVersion())
            End Using
            Using check As New VersionCheck(DocumentId)
                ' The leading slash replaces the whole path of the server address, so the check
                ' asks for a path the server does not serve and gets ServerError.
                check.Connector = New HttpConnector(New Uri(server.Address, "/elsewhere/"))
                Assert.Equal(OnlineStates.ServerError, check.IsOnline())
            End Using
        End Using
    End Sub
End Class
