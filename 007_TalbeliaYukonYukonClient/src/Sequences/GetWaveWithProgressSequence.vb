' Adds progress reporting to GetWaveSequence and pauses measuring around each chunk download. For
' every chunk, measuring is stopped and the command's progress events are forwarded. A Finally
' block then removes the handler and restarts measuring, even when StopMeasuring or the download
' throws.
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace Sequences
    Public Class GetWaveWithProgressSequence
        Inherits GetWaveSequence
        Implements IReportProgress

        Private _Log As Logger = New Logger(GetType(GetWaveWithProgressSequence).FullName)

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
            MyBase.New(commands)
        End Sub

        Protected Overrides ReadOnly Property Log As Logger
            Get
                Return _Log
            End Get
        End Property

        Protected Friend Overrides Sub GetWaveAndThrowExceptionOnWaveNotFound(action As Action)
            Try
                Me.StopMeasuring()
                Me.AttachToCommandProgressChangedEvent()
                MyBase.GetWaveAndThrowExceptionOnWaveNotFound(action)
            Finally
                Me.DettachFromCommandProgressChangedEvent()
                Me.StartMeasuring()
            End Try
        End Sub

        Private Sub AttachToCommandProgressChangedEvent()
            AddHandler MyBase.GetWaveCommand.ProgressChanged, AddressOf Me.OnCommandProgressChanged
        End Sub

        Private Sub DettachFromCommandProgressChangedEvent()
            ' RemoveHandler matches the delegate by target and method, so the handler added for
            ' this chunk is the one removed.
            RemoveHandler MyBase.GetWaveCommand.ProgressChanged, AddressOf Me.OnCommandProgressChanged
        End Sub

        Private Sub OnCommandProgressChanged(sender As Object, e As ProgressChangedEventArgs)
            ' Chunk progress is scaled to the whole download: chunk index 1 of 4 at 0.5 gives (1 +
            ' 0.5) / 4 = 0.375. During the first chunk TotalChunks is still 1, so that chunk
            ' reports as if it were the only one.
            Dim progress As Double = (Me.ChunkIndex + e.Progress) / Me.TotalChunks
            RaiseEvent ProgressChangedEvent(sender, New ProgressChangedEventArgs(progress))
        End Sub

        Private Event ProgressChangedEvent As EventHandler(Of ProgressChangedEventArgs) Implements IReportProgress.ProgressChanged
    End Class
End Namespace
