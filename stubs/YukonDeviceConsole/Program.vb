' Stand-in for the measuring device reached over the local measurement API (-i API), or on the
' Wi-Fi port 48879 for the Touch device over Wi-Fi: runs the simulated Yukon device of
' Talbelia.Devices.Yukon on 127.0.0.1, port 47806 unless another is given as the first argument.

Imports Talbelia.Devices.Yukon

Module Program

    Private Const ApiPort As Integer = 47806
    Private Const WifiPort As Integer = 48879

    Sub Main(args As String())
        Dim port = If(args.Length > 0, Integer.Parse(args(0)), ApiPort)
        Using server As New YukonTcpServer
            If port = ApiPort Then server.ConnectionType = "API Server"
            If port = WifiPort Then
                server.ModuleType = "T3"
                server.ConnectionType = "Wi-Fi"
            End If
            server.Start(port)
            System.Console.WriteLine("Yukon stand-in device listening on 127.0.0.1:" & port & " (Enter or Ctrl+C stops it)")
            ' Without a console input (ReadLine gives Nothing at once) it runs until killed.
            If System.Console.ReadLine() Is Nothing Then System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite)
            server.Stop()
        End Using
    End Sub

End Module
