Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace YukonAdapters
    ''' <summary>
    ''' Maps manual start and stop recording messages onto the recorder. It uses the injected
    ''' messenger, not Messenger.Default, and stays registered there until disposed.
    ''' </summary>
    Public Class ManualRecordMeasurementsAdapter
        Implements IDisposable
        Private ReadOnly _manualMeasurementsRecorder As ICanManualRecordMeasurements
        ''' <summary>
        ''' The messenger is kept so that Dispose unregisters from the same instance the constructor
        ''' registered with.
        ''' </summary>
        Private ReadOnly _messenger As IMessenger

        Public Sub New(manualMeasurementsRecorder As ICanManualRecordMeasurements, messenger As IMessenger)
            _manualMeasurementsRecorder = manualMeasurementsRecorder
            _messenger = messenger
            ' Both registrations use Me as the recipient, which lets Dispose remove them together.
            _messenger.Register(Of RequestManualStartRecordingMessage)(Me, New Action(Of RequestManualStartRecordingMessage)(AddressOf OnRequestManualStartRecording))
            _messenger.Register(Of RequestManualStopRecordingMessage)(Me, New Action(Of RequestManualStopRecordingMessage)(AddressOf OnRequestManualStopRecording))
        End Sub

        Private Sub OnRequestManualStartRecording(msg As RequestManualStartRecordingMessage)
            ' No recording state is tracked here, so each start message reaches the recorder, even
            ' repeated ones; the same holds for stop.
            _manualMeasurementsRecorder.StartManualRecording()
        End Sub

        Private Sub OnRequestManualStopRecording(msg As RequestManualStopRecordingMessage)
            _manualMeasurementsRecorder.StopManualRecording()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Unregistering by recipient alone drops both the start and stop handlers on this
            ' messenger in one call.
            _messenger.Unregister(Me)
        End Sub

    End Class

End Namespace
