' Maps command-line arguments onto properties through the CommandLine parser's attributes:
' positional session file names, connection interface, measurement stack, host address and a
' startup command URI. Derived getters turn the raw values into usable ones, picking a session
' file from the positional list and resolving the address text into an IPAddress. GetUsage builds
' the help screen by letting the parser reflect over this same class.
Imports System.Net

Imports CommandLine
Imports CommandLine.Text

Public Class CommandLineOptions
    <Value(0)>
    Public Property SessionFileNames As IList(Of String)

    ''' <summary>
    ''' Gives an empty string unless at least two positional values were given, and then the last
    ''' one wins: arguments 'a.agold b.agold' give 'b.agold', while a lone 'a.agold' gives an empty
    ''' string.
    ''' </summary>
    Public ReadOnly Property SessionFileName As String
        Get
            If SessionFileNames Is Nothing OrElse SessionFileNames.Count <= 1 Then
                Return String.Empty
            Else
                Return SessionFileNames.Last()
            End If
        End Get
    End Property

    <[Option]("i"c, "interface", Default:=ConnectionInterfaceType.Undefined, HelpText := "Select connection interface:
'USB': First connected USB device, 
'WifiAccessPoint': First device in AccessPoint Mode via WiFi, 
'API': Connect to the specified IP-Address or Hostname (see -a and --address), 
'Simulator': Replay raw data via USB")>
    Public Property ConnectionInterface As ConnectionInterfaceType

    <[Option]("s"c, "stack", Default:=ConnectionMeasurementStack.Undefined, HelpText := "Select connection stack:
'ManualMode': Measure with manual settings,
'PresetMode': Measure with preset file")>
    Public Property ConnectionStack As ConnectionMeasurementStack

    <[Option]("a"c, "address", Default:="", HelpText := "The IP-Address or hostname that should be used if -i is set to 'API'.")>
    Public Property HostOrIP As String


    ''' <summary>
    ''' Blank or whitespace text gives the loopback address. Text that parses as an address is used
    ''' directly. Anything else is looked up through DNS and the first returned address is taken, so
    ''' a failed lookup throws from this getter.
    ''' </summary>
    Public ReadOnly Property IpAddress() As IPAddress
        Get
            Dim returnValue As IPAddress = Nothing

            If String.IsNullOrWhiteSpace(HostOrIP) Then
                ' If nothing specified: assume localhost
                returnValue = IPAddress.Loopback
            ElseIf Not IPAddress.TryParse(HostOrIP, returnValue) Then
                ' parsing failed: try resolve name
                returnValue = Dns.GetHostEntry(HostOrIP).AddressList.First()
            End If

            Return returnValue
        End Get
    End Property


    <[Option]("c"c, "startupCommand", Default:="", HelpText := "Command in URI format, which is executed after startup is finished.
Format:  'accu-gold3:<resourcePath>/<command>?<parameters>'
Example: 'accu-gold3:settings/measuring/profile/view?profileId=p-40'")>
    Public Property StartupCommand As String

    ''' <summary>
    ''' Builds the help text: the usage lines, then the option list. The returned HelpText reaches
    ''' the String result through its conversion to String.
    ''' </summary>
    Public Function GetUsage() As String
        Dim help = New HelpText With {
            .Heading = New HeadingInfo("Accu-Gold 3", My.Application.Info.Version.ToString()),
            .Copyright = New CopyrightInfo(My.Application.Info.CompanyName, 2021),
            .AdditionalNewLineAfterOption = True,
            .AddDashesToOption = True
            }
        help.AddPreOptionsLine("Please read user manual for usage instructions.")
        help.AddPreOptionsLine("Sample Usage:")
        help.AddPreOptionsLine("AccuGold.exe -d USB c:\temp\sessionToOpen.agold")
        ' Parsing an empty argument array produces a result that carries this class's option
        ' metadata, and AddOptions writes the option list from it.
        help.AddOptions(New Parser().ParseArguments(Of CommandLineOptions)(New String() {}))
        Return help
    End Function
End Class
