Imports System.IO
Imports System.IO.Pipes
Imports System.Threading
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Messages

''' <summary>
''' Keeps the application to one instance per user session. The first instance owns a named
''' mutex and listens on a named pipe; a later instance finds the mutex taken, hands its
''' command-line arguments to the first through the pipe and shuts down. The first instance
''' passes them on as a <see cref="NewAppInstanceDetectedMessage" />.
''' </summary>
Public Class ApplicationInstanceWatchdog

    Private Const InstanceName As String = "Talbelia.AccuGold.UI.SingleInstance"
    Private Const ConnectTimeoutMilliseconds As Integer = 3000

    ' Made at the first line logged: a logger takes its writer when it is made, and Application
    ' creates the watchdog before it sets the log writer factory.
    Private Shared ReadOnly _logger As New Lazy(Of Logger)(Function() New Logger(GetType(ApplicationInstanceWatchdog)))

    Private ReadOnly _mutex As Mutex
    Private ReadOnly _isOtherInstanceRunning As Boolean
    Private _listener As Thread

    Public Sub New()
        Dim createdNew As Boolean
        _mutex = New Mutex(True, InstanceName, createdNew)
        _isOtherInstanceRunning = Not createdNew
    End Sub

    ''' <summary>
    ''' True when another instance held the mutex when this one was created.
    ''' </summary>
    Public ReadOnly Property IsOtherInstanceRunning As Boolean
        Get
            Return _isOtherInstanceRunning
        End Get
    End Property

    ''' <summary>
    ''' Sends the arguments to the running instance. A failure is logged; the caller shuts down
    ''' either way.
    ''' </summary>
    Public Sub NotifyOtherInstance(args As String())
        Try
            Using pipe As New NamedPipeClientStream(".", InstanceName, PipeDirection.Out)
                pipe.Connect(ConnectTimeoutMilliseconds)
                Using writer As New BinaryWriter(pipe)
                    writer.Write(args.Length)
                    For Each arg In args
                        writer.Write(arg)
                    Next
                End Using
            End Using
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is TimeoutException
            _logger.Value.Log(LogLevel.Warning, $"Could not notify the running instance: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Starts a background thread that accepts one connection after another and sends the
    ''' arguments it reads as a <see cref="NewAppInstanceDetectedMessage" />.
    ''' </summary>
    Public Sub StartListeningToOtherInstances()
        If _listener IsNot Nothing Then Return
        _listener = New Thread(AddressOf Listen) With {.IsBackground = True, .Name = "ApplicationInstanceWatchdog"}
        _listener.Start()
    End Sub

    Private Sub Listen()
        Do
            Try
                Using pipe As New NamedPipeServerStream(InstanceName, PipeDirection.In, 1)
                    pipe.WaitForConnection()
                    Dim args As String()
                    Using reader As New BinaryReader(pipe)
                        Dim count = reader.ReadInt32()
                        args = New String(count - 1) {}
                        For i = 0 To count - 1
                            args(i) = reader.ReadString()
                        Next
                    End Using
                    _logger.Value.Log(LogLevel.Information, "Another instance was started and passed its arguments")
                    Messenger.Default.Send(New NewAppInstanceDetectedMessage(args))
                End Using
            Catch ex As IOException
                _logger.Value.Log(LogLevel.Warning, $"Reading from another instance failed: {ex.Message}")
            End Try
        Loop
    End Sub

End Class
