Imports System.Net
Imports System.Reflection
Imports Talbelia.AccuGold.ViewModel
Imports Xunit

''' <summary>
''' The locator parses the program's arguments (the first one is the program itself) before it builds anything.
''' </summary>
Public Class CommandLineTests

    ''' <summary>
    ''' Reaches the locator's private static parser by reflection, so the tests see the options
    ''' exactly as the program's arguments would give them; if the method is renamed or stops being
    ''' static, GetMethod returns Nothing and the call below fails.
    ''' </summary>
    Private Shared Function Parse(ParamArray args As String()) As CommandLineOptions
        Dim method = GetType(ViewModelLocator).GetMethod("ParseCommandLineOptions", BindingFlags.NonPublic Or BindingFlags.Static)
        ' The string array is wrapped in an Object array so that it arrives as the parser's single
        ' String() argument rather than being spread over several parameters.
        Return DirectCast(method.Invoke(Nothing, New Object() {args}), CommandLineOptions)
    End Function

    <Fact>
    Public Sub ApiConnectionAddressAndSessionFileAreTakenFromTheCommandLine()
        ' "AccuGold.exe" comes first as the program itself; "-i" picks the interface, "-a" the
        ' address, and the bare last argument is the session file.
        Dim options = Parse("AccuGold.exe", "-i", "API", "-a", "127.0.0.1", "file.agold3")

        Assert.Equal(ConnectionInterfaceType.API, options.ConnectionInterface)
        Assert.Equal(IPAddress.Loopback, options.IpAddress)
        Assert.Equal("file.agold3", options.SessionFileName)
    End Sub

    <Fact>
    Public Sub UnknownOptionIsRefusedAndNothingOfTheLineIsTaken()
        Dim options = Parse("AccuGold.exe", "-i", "API", "--bogus", "file.agold3")

        ' "-i API" is dropped too, even though it came before the unknown option; the file name
        ' ends up empty rather than Nothing.
        Assert.Equal(ConnectionInterfaceType.Undefined, options.ConnectionInterface)
        Assert.Equal(String.Empty, options.SessionFileName)
    End Sub
End Class
