' Wraps another serial reader so that every read is preceded by a request to stop recording and a
' fixed wait. Events from the wrapped reader are re-raised unchanged, with their original sender,
' so subscribers see the inner reader's results through this object.
Namespace Helpers
Public Class AGDMOfflineSerialReaderWrapper
    Implements IReadTheSerialFromAGDM


    Private ReadOnly _serialReader As IReadTheSerialFromAGDM
    Private ReadOnly _readSerialDelay As TimeSpan
    Private ReadOnly _messenger As GalaSoft.MvvmLight.Messaging.IMessenger
    Public Event StateChanged As EventHandler(Of AGDMSerialStateChangedEventArgs) Implements IReadTheSerialFromAGDM.StateChanged

    Public Sub New(serialReader As IReadTheSerialFromAGDM, messenger As GalaSoft.MvvmLight.Messaging.IMessenger)
        ' Seven seconds is the default wait between the stop request and the read.
        Me.New(serialReader, TimeSpan.FromSeconds(7), messenger)
    End Sub
    Public Sub New(serialReader As IReadTheSerialFromAGDM, readSerialDelay As TimeSpan, messenger As GalaSoft.MvvmLight.Messaging.IMessenger)
        _serialReader = serialReader
        _readSerialDelay = readSerialDelay
        _messenger = messenger
        AddHandler _serialReader.StateChanged, AddressOf OnSerialReaderStateChangedEvent
    End Sub

    Private Sub OnSerialReaderStateChangedEvent(sender As Object, e As AGDMSerialStateChangedEventArgs)
        RaiseEvent StateChanged(sender, e)
    End Sub

    Public Sub ReadSerialAsync() Implements IReadTheSerialFromAGDM.ReadSerialAsync
        ' Returns at once; the message, the blocking sleep and the inner call all run on a
        ' thread-pool thread, and the inner read starts only after the delay has passed.
        Task.Run(Sub()
                     _messenger.Send(Of Messages.RequestStopRecordingMessage)(New Messages.RequestStopRecordingMessage)
                     Threading.Thread.Sleep(_readSerialDelay)
                     _serialReader.ReadSerialAsync()
                 End Sub)
    End Sub
End Class
End Namespace
