Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Obdedex.BuildingBlocks.Telemetry
Imports Obdedex.BuildingBlocks.Telemetry.Sentry
Imports Xunit

Public Class TelemetryTests

    ''' <summary>
    ''' In-memory settings that let the test read back the level and the version Telemetry stores,
    ''' and count how often Save is called.
    ''' </summary>
    Private Class Settings
        Implements IHoldTelemetrySettings

        Public Property AnalyticsLevel As TelemetryLevel Implements IHoldTelemetrySettings.AnalyticsLevel
        Public Property LastLaunchedVersion As String Implements IHoldTelemetrySettings.LastLaunchedVersion
        Public Property Saves As Integer

        Public Sub Save() Implements IHoldTelemetrySettings.Save
            Saves += 1
        End Sub
    End Class

    ''' <summary>
    ''' Stands for the telemetry server on loopback: answers each request with 200 and counts them.
    ''' </summary>
    Private Class LoopbackEndpoint
        Implements IDisposable

        ''' <summary>
        ''' Port 0 lets the operating system choose a free port, and Dsn reads that port back from
        ''' LocalEndpoint.
        ''' </summary>
        Private ReadOnly _listener As New TcpListener(IPAddress.Loopback, 0)
        Private _requests As Integer

        Public Sub New()
            _listener.Start()
            ' The accept loop is started without being awaited, so the constructor returns at
            ' once. Stop in Dispose makes the pending accept throw, and the empty Catch ends the
            ' loop.
            Call AcceptAsync()
        End Sub

        Public ReadOnly Property Dsn As String
            Get
                ' Sentry DSN form: "public" is the key, the host and port are the loopback
                ' listener, and 1 is the project id.
                Return $"http://public@127.0.0.1:{CType(_listener.LocalEndpoint, IPEndPoint).Port}/1"
            End Get
        End Property

        Public ReadOnly Property Requests As Integer
            Get
                ' _requests is incremented on the continuation of the accept loop, so the test
                ' thread reads it with Volatile.Read.
                Return Volatile.Read(_requests)
            End Get
        End Property

        Private Async Function AcceptAsync() As Task
            Try
                Do
                    Using client = Await _listener.AcceptTcpClientAsync()
                        Dim stream = client.GetStream()
                        Dim buffer(65535) As Byte
                        ' A single read of up to 65536 bytes is taken as one request; the HTTP
                        ' content is never parsed, so every connection that sends anything counts
                        ' once.
                        Await stream.ReadAsync(buffer, 0, buffer.Length)
                        Interlocked.Increment(_requests)
                        ' "Connection: close" makes the client open a new connection for each
                        ' request, and that keeps one accepted connection equal to one counted
                        ' request.
                        Dim reply = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Length: 0" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                        Await stream.WriteAsync(reply, 0, reply.Length)
                    End Using
                Loop
            Catch
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _listener.Stop()
        End Sub
    End Class

    ''' <summary>
    ''' Sentry keeps an installation id per DSN in local application data.
    ''' </summary>
    Private Shared Sub DeleteSentryInstallationFolder(dsn As String)
        Using sha = System.Security.Cryptography.SHA1.Create()
            ' The folder name is the SHA-1 of the UTF-8 DSN written as upper-case hex, two
            ' characters per byte, giving 40 characters.
            Dim hash = String.Concat(sha.ComputeHash(Text.Encoding.UTF8.GetBytes(dsn)).Select(Function(b) b.ToString("X2")))
            Dim folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Sentry", hash)
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        End Using
    End Sub

    <Fact>
    Public Sub NothingIsSentAtTheOffLevelAndOnlyErrorsAtTheCrashesLevel()
        Using endpoint As New LoopbackEndpoint()
            Dim telemetry As New Telemetry(New SentryTelemetry(), New Settings(), "3.1.0.0")
            ' The level is set before Start, so nothing can be sent while telemetry is being set
            ' up.
            telemetry.SetAnalyticsLevel(TelemetryLevel.Off)
            telemetry.Start(endpoint.Dsn)
            Try
                telemetry.TrackEvent("App Start", New Dictionary(Of String, String) From {{"Monitor Count", "2"}})
                telemetry.TrackEvent("Journal", "Command", "OpenSession")
                ' The crash is captured through SentrySdk directly rather than through Telemetry,
                ' so the Off level must stop crash reports as well as tracked events.
                Global.Sentry.SentrySdk.CaptureException(New InvalidOperationException("crash"))
                ' Flush waits up to two seconds for queued sends, so a count of zero means nothing
                ' was sent, not merely that it is still pending.
                Global.Sentry.SentrySdk.Flush(TimeSpan.FromSeconds(2))
                Assert.Equal(0, endpoint.Requests)

                telemetry.SetAnalyticsLevel(TelemetryLevel.CrashesOnly)
                telemetry.TrackEvent("Journal", "Command", "OpenSession")
                Global.Sentry.SentrySdk.Flush(TimeSpan.FromSeconds(2))
                Assert.Equal(0, endpoint.Requests)
                Global.Sentry.SentrySdk.CaptureException(New InvalidOperationException("crash"))
                Global.Sentry.SentrySdk.Flush(TimeSpan.FromSeconds(2))
                ' The endpoint may count the request after Flush has returned, so the count is
                ' polled for up to 2000 ms.
                Assert.True(SpinWait.SpinUntil(Function() endpoint.Requests > 0, 2000))
            Finally
                ' SentrySdk is static, so it is closed and the DSN's folder is removed so that the
                ' next test starts from a clean SDK and disk.
                Global.Sentry.SentrySdk.Close()
                DeleteSentryInstallationFolder(endpoint.Dsn)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ChosenLevelIsKeptAndAnUpdateIsSeenOncePerVersion()
        Dim settings As New Settings With {.AnalyticsLevel = TelemetryLevel.FullDataAndCrashes}
        Dim firstRun As New Telemetry(New SentryTelemetry(), settings, "3.1.0.0")
        Assert.Equal(TelemetryLevel.FullDataAndCrashes, firstRun.GetAnalyticsLevel())
        ' An earlier version must be stored for a launch to count as an update, so this first
        ' instance is not one.
        Assert.False(firstRun.IsFirstLaunchAfterUpdate())
        firstRun.SetAnalyticsLevel(TelemetryLevel.NoData)
        ' SetAnalyticsLevel writes the new level through to the settings object.
        Assert.Equal(TelemetryLevel.NoData, settings.AnalyticsLevel)

        ' The same version as before does not count as an update.
        Assert.False(New Telemetry(New SentryTelemetry(), settings, "3.1.0.0").IsFirstLaunchAfterUpdate())
        Dim updated As New Telemetry(New SentryTelemetry(), settings, "3.2.0.0")
        Assert.True(updated.IsFirstLaunchAfterUpdate())
        Assert.True(updated.IsFirstLaunchAfterUpdate())
        Assert.Equal("3.2.0.0", settings.LastLaunchedVersion)
        ' A new instance with the version now stored no longer counts as an update, so an update
        ' is seen once per version.
        Assert.False(New Telemetry(New SentryTelemetry(), settings, "3.2.0.0").IsFirstLaunchAfterUpdate())
    End Sub

    <Fact>
    Public Sub ElapsedTimeIsSentAsARange()
        ' Durations go into buckets: 0.4 s is in "0-1 s", 3.2 s in "2-5 s", and anything from 300
        ' s on, such as 400 s, is in the open bucket "300+ s".
        Assert.Equal("0-1 s", Telemetry.TranslateElapsedSecondsForTracking(0.4))
        Assert.Equal("2-5 s", Telemetry.TranslateElapsedSecondsForTracking(3.2))
        Assert.Equal("300+ s", Telemetry.TranslateElapsedSecondsForTracking(400.0))
    End Sub
End Class
