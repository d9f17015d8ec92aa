' Records a "Device Error" telemetry event when a YukonStateChangedMessage brings a new state that
' YukonStateChecker counts as an error. The last seen state is kept, so repeats of the same state
' send nothing. A state that is not an error still replaces it, so returning to the same error
' later is reported again. Dispose unregisters from the messenger, after which no events are sent.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Telemetry
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Astatine.Yukon

Public Class YukonStateAnalytics
    Implements IDisposable

    Private ReadOnly _telemetry As ITelemetry
    Private ReadOnly _messenger As IMessenger

    Private _lastState As YukonState

    Public Sub New(telemetry As ITelemetry, messenger As IMessenger)
        _telemetry = telemetry
        _messenger = messenger

        _messenger.Register(Of YukonStateChangedMessage)(Me, AddressOf OnYukonStateChangedMessage)
    End Sub

    Private Sub OnYukonStateChangedMessage(msg As YukonStateChangedMessage)
        Dim newYukonState = msg.Content
        If _lastState = newYukonState Then
            Return
        End If

        _lastState = newYukonState

        If YukonStateChecker.IsErrorState(newYukonState) Then
            ' The state's text is sent under the key "State".
            _telemetry.TrackEvent("Device Error", "State", newYukonState.ToString())
        End If
    End Sub

#Region "IDisposable Support"
    Private _disposedValue As Boolean ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        If _disposedValue Then
            Return
        End If

        If disposing Then
            _messenger.Unregister(Me)
        End If

        _disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
