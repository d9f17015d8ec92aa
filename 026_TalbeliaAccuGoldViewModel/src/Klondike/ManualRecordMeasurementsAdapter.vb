Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Klondike.KlondikeClient.Contracts

Namespace Klondike
''' <summary>
''' Listens for requests to start/stop recording measurements and forwards those requests to the device.
''' Indicates when the device has started/stopped recording measurements.
''' </summary>
Public Class ManualRecordMeasurementsAdapter
    Private ReadOnly _manualMeasurementsRecorder As ICanManualRecordMeasurements
    Private ReadOnly _messenger As IMessenger

    ''' <summary>
    ''' Registration happens here, so requests sent before construction are not seen. Each request
    ''' is forwarded without checking whether recording is already running, and the message contents
    ''' are not used.
    ''' </summary>
    Public Sub New(ByVal manualMeasurementsRecorder As ICanManualRecordMeasurements, messenger As IMessenger)
        _manualMeasurementsRecorder = manualMeasurementsRecorder
        _messenger = messenger

        _messenger.Register(Of RequestManualStartRecordingMessage)(Me, AddressOf OnRequestManualStartRecording)
        _messenger.Register(Of RequestManualStopRecordingMessage)(Me, AddressOf OnRequestManualStopRecording)
    End Sub

    Private Sub OnRequestManualStartRecording(ByVal msg As RequestManualStartRecordingMessage)
        _manualMeasurementsRecorder.StartRecording()
    End Sub

    Private Sub OnRequestManualStopRecording(ByVal msg As RequestManualStopRecordingMessage)
        _manualMeasurementsRecorder.StopRecording()
    End Sub
End Class
End Namespace
