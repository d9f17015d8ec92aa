' Host of the stand-in update server: DorbeLioUpdateServer [port] [id=version ...]
Module Program
    Sub Main(args As String())
        Dim port = If(args.Length > 0, Integer.Parse(args(0)), 47900)
        Dim versions As New Dictionary(Of String, Version)
        For Each pair In args.Skip(1)
            Dim parts = pair.Split("="c)
            versions(parts(0)) = Version.Parse(parts(1))
        Next
        Using server As New UpdateServer(port, versions)
            server.Start()
            Console.WriteLine($"Update server stand-in at {server.Address}; Enter ends it.")
            Console.ReadLine()
        End Using
    End Sub
End Module
