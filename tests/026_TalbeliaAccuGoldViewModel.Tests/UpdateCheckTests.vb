Imports System.Configuration
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports DorbeLioUpdateServer
Imports Obdedex.BuildingBlocks.DorbeLio
Imports Talbelia.AccuGold.ViewModel.Helpers.Update
Imports Xunit

''' <summary>
''' The about view's update checker asks the update server named by DorbeLio's UpdateServerAddress
''' setting; here that is the stand-in server on a free loopback port.
''' </summary>
Public Class UpdateCheckTests

    Private Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    <Fact>
    Public Sub UpdateCheckerReportsTheNewerVersionOfTheServer()
        Dim settingsType = GetType(VersionCheck).Assembly.GetType("Obdedex.BuildingBlocks.DorbeLio.My.MySettings")
        Dim settings = DirectCast(settingsType.GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        Dim address = CStr(settings("UpdateServerAddress"))
        Using server As New UpdateServer(FreePort(), New Dictionary(Of String, Version) From {{UpdateChecker.TalbeliaIdForAccuGold, New Version(9, 1, 0, 0)}})
            server.Start()
            settings("UpdateServerAddress") = server.Address.ToString()
            Try
                Using checker As New UpdateChecker()
                    SpinWait.SpinUntil(Function() checker.UpdateFailed OrElse checker.ApplicationIsUpToDate OrElse checker.UpdateStateText.Contains("9.1.0.0"), 10000)

                    Assert.False(checker.UpdateFailed, checker.UpdateStateText & " " & checker.UpdateStateTooltip)
                    Assert.True(checker.UpdateNewerVersionIsAvailable)
                    Assert.Contains("9.1.0.0", checker.UpdateStateText)
                End Using
            Finally
                settings("UpdateServerAddress") = address
            End Try
        End Using
    End Sub
End Class
