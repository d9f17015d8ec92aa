Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports Obdedex.BuildingBlocks.Serial
Imports Obdedex.BuildingBlocks.Serial.Contract
Imports Xunit

Public Class SerialTests

    ''' <summary>
    ''' In-memory port: ReadLine returns the scripted Answer, or throws TimeoutException when Answer
    ''' is Nothing, standing in for a port where no device replies.
    ''' </summary>
    Private Class FakePort
        Implements ISerialPort

        Public Property Answer As String
        Public Property Written As New List(Of String)
        Public Property IsOpen As Boolean Implements ISerialPort.IsOpen
        Public Property Disposed As Boolean
        Public Event DataReceived As SerialDataReceivedEventHandler Implements ISerialPort.DataReceived
        Public Property ReadTimeout As Integer Implements ISerialPort.ReadTimeout
        Public Property WriteTimeout As Integer Implements ISerialPort.WriteTimeout
        ''' <summary>
        ''' Has no setter here, so it stays Nothing.
        ''' </summary>
        Public ReadOnly Property BaseStream As Stream Implements ISerialPort.BaseStream

        Public Sub Open() Implements ISerialPort.Open
            IsOpen = True
        End Sub

        Public Sub Close() Implements ISerialPort.Close
            IsOpen = False
        End Sub

        Public Function ReadExisting() As String Implements ISerialPort.ReadExisting
            Return ""
        End Function

        Public Function ReadLine() As String Implements ISerialPort.ReadLine
            If Answer Is Nothing Then Throw New TimeoutException()
            Return Answer
        End Function

        Public Sub WriteLine(text As String) Implements ISerialPort.WriteLine
            Written.Add(text)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Disposed = True
            IsOpen = False
        End Sub
    End Class

    ''' <summary>
    ''' Acts as both enumerator and factory. Port names are the Answers keys, and each Create makes
    ''' a new FakePort carrying that key's answer. Every name and port pair is logged, probes
    ''' included.
    ''' </summary>
    Private Class Ports
        Implements ISerialPortEnumerator, ISerialPortFactory

        Public ReadOnly Answers As New Dictionary(Of String, String)
        Public ReadOnly Created As New List(Of Tuple(Of String, FakePort))

        Public Function GetPortNames() As IEnumerable(Of String) Implements ISerialPortEnumerator.GetPortNames
            Return Answers.Keys.ToList()
        End Function

        Public Function Create(portName As String) As ISerialPort Implements ISerialPortFactory.Create
            ' The name must have been added to Answers; otherwise the indexer throws
            ' KeyNotFoundException.
            Dim port As New FakePort With {.Answer = Answers(portName)}
            Created.Add(Tuple.Create(portName, port))
            Return port
        End Function
    End Class

    ''' <summary>
    ''' Probes each port with "ID?" and accepts any answer that starts with the fixed prefix, using
    ''' an ordinal comparison.
    ''' </summary>
    Private Class DeviceScanner
        Inherits SerialPortScanner

        Public Sub New(ports As Ports)
            MyBase.New(ports, ports)
        End Sub

        Protected Overrides ReadOnly Property TestCommand As String
            Get
                Return "ID?"
            End Get
        End Property

        Protected Overrides Function AnswerIsAsExpected(answer As String) As Boolean
            Return answer.StartsWith("YUKON", StringComparison.Ordinal)
        End Function
    End Class

    <Fact>
    Public Sub AutoPortIsTheFirstPortThatAnswersAsTheDevice()
        Dim ports As New Ports()
        ports.Answers.Add("COM1", Nothing)
        ports.Answers.Add("COM2", "MODEM")
        ports.Answers.Add("COM3", "YUKON 1.2")
        ports.Answers.Add("COM4", "YUKON 1.3")
        ' The settings name no port, so the provider has to scan.
        Dim provider As New SerialPortProvider(New CommunicationSettings(), New DeviceScanner(ports), ports)

        ' COM1 times out, COM2 answers with the wrong text, and COM3 matches. The scan stops
        ' there, so COM4 is never created.
        Dim port = provider.GetSerialPort()

        Assert.Same(port, ports.Created.Last().Item2)
        Assert.Equal("COM3", ports.Created.Last().Item1)
        Assert.False(ports.Created.Any(Function(c) c.Item1 = "COM4"))
        ' The COM3 probe received only the test command and was disposed after the check. The
        ' scanner gave it a 250 ms read timeout.
        Dim probe = ports.Created.First(Function(c) c.Item1 = "COM3").Item2
        Assert.Equal({"ID?"}, probe.Written)
        Assert.True(probe.Disposed)
        Assert.Equal(250, probe.ReadTimeout)
    End Sub

    <Fact>
    Public Sub FindAllListsEveryMatchingPort()
        Dim ports As New Ports()
        ports.Answers.Add("COM3", "YUKON 1.2")
        ports.Answers.Add("COM5", Nothing)
        ports.Answers.Add("COM4", "YUKON 1.3")

        ' FindAllAsync probes every port instead of stopping at the first match. COM5 times out
        ' and is left out, and the results follow enumeration order.
        Dim found = New DeviceScanner(ports).FindAllAsync().Result

        Assert.Equal({New SerialPortInfo("COM3"), New SerialPortInfo("COM4")}, found)
        ' SerialPortInfo values with the same name are equal and hash alike, so the set collapses
        ' to one entry.
        Assert.Single(New HashSet(Of SerialPortInfo) From {found.First(), New SerialPortInfo("COM3")})
    End Sub

    <Fact>
    Public Sub ScanningWithoutPortsOrWithoutAnAnsweringDeviceFails()
        Dim none As New DeviceScanner(New Ports())
        ' With no ports at all, or no port that answers correctly, both Find methods fail with
        ' DirectoryNotFoundException. GetAwaiter().GetResult() rethrows it unwrapped, not inside
        ' an AggregateException.
        Assert.Throws(Of DirectoryNotFoundException)(Sub() none.FindFirstAsync().GetAwaiter().GetResult())
        Dim ports As New Ports()
        ports.Answers.Add("COM1", Nothing)
        Dim silent As New DeviceScanner(ports)
        Assert.Throws(Of DirectoryNotFoundException)(Sub() silent.FindAllAsync().GetAwaiter().GetResult())
        Assert.Throws(Of DirectoryNotFoundException)(Sub() silent.FindFirstAsync().GetAwaiter().GetResult())
    End Sub

    <Fact>
    Public Sub ConfiguredPortIsUsedWithoutScanning()
        Dim ports As New Ports()
        ports.Answers.Add("COM7", Nothing)
        Dim settings As New CommunicationSettings With {.PortName = "COM7"}

        ' A configured port name is opened directly: only one port is created and no test command
        ' is written to it.
        Call New SerialPortProvider(settings, New DeviceScanner(ports), ports).GetSerialPort()

        Assert.Equal("COM7", ports.Created.Single().Item1)
        Assert.Empty(ports.Created.Single().Item2.Written)
    End Sub

    <Fact>
    Public Sub ActiveConnectionWithoutDataReportsATimeout()
        Dim ports As New Ports()
        ports.Answers.Add("COM7", Nothing)
        ' The 50 ms read timeout keeps the failing background read short.
        Dim settings As New CommunicationSettings With {.PortName = "COM7", .SerialReadTimeout = TimeSpan.FromMilliseconds(50)}
        Dim errors As New List(Of Exception)
        Using communication As New SerialPortCommunication(New SerialPortProvider(settings, New DeviceScanner(ports), ports), settings)
            ' The handler runs on the thread that reads, so both sides take the lock on the list.
            AddHandler communication.ExceptionOccurredEvent, Sub(s, e)
                                                                 SyncLock errors
                                                                     errors.Add(e.GetException())
                                                                 End SyncLock
                                                             End Sub
            ' Sending before Open throws InvalidOperationException.
            Assert.Throws(Of InvalidOperationException)(Sub() communication.Send("x"))

            communication.Open()
            communication.Send("GET /system/state")
            ' Waits up to 2 s. The fake's ReadLine throws TimeoutException, and that error arrives
            ' through the event rather than being thrown to the caller of Send.
            SpinWait.SpinUntil(Function() errors.Count > 0, 2000)
            Dim firstError As Exception
            SyncLock errors
                firstError = errors.First()
            End SyncLock

            Assert.IsType(Of TimeoutException)(firstError)
            Assert.Equal({"GET /system/state"}, ports.Created.Single().Item2.Written)
        End Using
    End Sub
End Class
