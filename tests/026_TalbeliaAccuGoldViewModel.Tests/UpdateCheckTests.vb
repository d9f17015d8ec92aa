Imports System.Configuration
Imports System.IO.Abstractions
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports DorbeLioUpdateServer
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.BuildingBlocks.DorbeLio
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.Helpers.Update
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Xunit

''' <summary>
''' The about view's and the start's update checks ask the update server named by DorbeLio's
''' UpdateServerAddress setting; here that is the stand-in server on a free loopback port.
''' </summary>
Public Class UpdateCheckTests

    Private Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    ''' <summary>Runs a check while the setting names the stand-in server, which knows only the program's product id.</summary>
    Private Shared Sub WithUpdateServer(latest As Version, check As Action)
        Dim settingsType = GetType(VersionCheck).Assembly.GetType("Obdedex.BuildingBlocks.DorbeLio.My.MySettings")
        Dim settings = DirectCast(settingsType.GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        Dim address = CStr(settings("UpdateServerAddress"))
        Using server As New UpdateServer(FreePort(), New Dictionary(Of String, Version) From {{UpdateChecker.TalbeliaIdForAccuGold, latest}})
            server.Start()
            settings("UpdateServerAddress") = server.Address.ToString()
            Try
                check()
            Finally
                settings("UpdateServerAddress") = address
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub UpdateCheckerReportsTheNewerVersionOfTheServer()
        WithUpdateServer(New Version(9, 1, 0, 0),
                         Sub()
                             Using checker As New UpdateChecker()
                                 SpinWait.SpinUntil(Function() checker.UpdateFailed OrElse checker.ApplicationIsUpToDate OrElse checker.UpdateStateText.Contains("9.1.0.0"), 10000)

                                 Assert.False(checker.UpdateFailed, checker.UpdateStateText & " " & checker.UpdateStateTooltip)
                                 Assert.True(checker.UpdateNewerVersionIsAvailable)
                                 Assert.Contains("9.1.0.0", checker.UpdateStateText)
                             End Using
                         End Sub)
    End Sub

    ''' <summary>
    ''' The check the Model runs when the start asks for it, as the main view is rendered, offers
    ''' the server's newer version.
    ''' </summary>
    <Fact>
    Public Sub TheStartsUpdateCheckOffersTheServersNewerVersion()
        Talbelia.AccuGold.ViewModel.My.MySettings.Default.LastUpdateCheckDate = New Date(2000, 1, 1)
        Dim offered As New ManualResetEventSlim()
        Messenger.Default.Register(Of ShowUpdateAvailableMessage)(Me, Sub(m) offered.Set())
        Dim appMessenger As New Messenger()
        Dim model As New Model(New EmptyMeasurementDevice(), New FileSystem(), "", appMessenger, New InlineDispatcher())
        Try
            WithUpdateServer(New Version(99, 0, 0, 0),
                             Sub()
                                 appMessenger.Send(New CheckAppVersionUpdateMessage())
                                 Assert.True(offered.Wait(10000), "no update was offered")
                             End Sub)
        Finally
            Messenger.Default.Unregister(Me)
            GC.KeepAlive(model)
        End Try
    End Sub
End Class
