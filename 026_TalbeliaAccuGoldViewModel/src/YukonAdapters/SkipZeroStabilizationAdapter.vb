' Bridges a zero-stabilizing Yukon source and the MVVM Light messenger in both directions.
' Countdown events from the reporter are converted and rebroadcast as
' YukonZeroStabilizingCountdownDurationDataChangedMessage. Any RequestSkipStabilizationMessage
' sent on Messenger.Default is forwarded to the skipper. Both subscriptions are made in the
' constructor and removed in Dispose, so the adapter keeps relaying until it is disposed.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace YukonAdapters
Public Class SkipZeroStabilizationAdapter
    Implements IDisposable
    Private ReadOnly _zeroStabilizingCountdownDurationReporter As IReportZeroStabilizingCountdownDurationData
    Private ReadOnly _zeroStabilizationSkipper As ICanSkipZeroStabilizing
    Private _disposedValue As Boolean

    Public Sub New(zeroStabilizationSkipper As ICanSkipZeroStabilizing, zeroStabilizingCountdownDurationReporter As IReportZeroStabilizingCountdownDurationData)
        _zeroStabilizationSkipper = zeroStabilizationSkipper
        _zeroStabilizingCountdownDurationReporter = zeroStabilizingCountdownDurationReporter
        AddHandler _zeroStabilizingCountdownDurationReporter.ZeroStabilizingCountdownDurationDataChanged, AddressOf OnZeroStabilizingCountdownDurationDataChanged
        Messenger.Default.Register(Of RequestSkipStabilizationMessage)(Me, AddressOf OnRequestSkipStabilization)
    End Sub


    Private Sub OnZeroStabilizingCountdownDurationDataChanged(sender As Object, e As YukonDataEventArgs)
        ' The raw e.Results are converted into typed countdown data first, so listeners receive
        ' the converted object and not the Yukon result set.
        Dim countdownData As YukonZeroStabilizingCountdownDurationData = YukonZeroStabilizingCountdownDurationDataConverter.Convert(e.Results)
        Messenger.Default.Send(Of YukonZeroStabilizingCountdownDurationDataChangedMessage)(New YukonZeroStabilizingCountdownDurationDataChangedMessage(countdownData))
    End Sub

    Private Sub OnRequestSkipStabilization(msg As RequestSkipStabilizationMessage)
        _zeroStabilizationSkipper.SkipZeroStabilizing()
    End Sub


    ''' <summary>
    ''' Once this has run, even with disposing False, later calls skip the unsubscribe because
    ''' _disposedValue is already True.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _disposedValue Then
            If disposing Then
                RemoveHandler _zeroStabilizingCountdownDurationReporter.ZeroStabilizingCountdownDurationDataChanged, AddressOf OnZeroStabilizingCountdownDurationDataChanged
                Messenger.Default.Unregister(Of RequestSkipStabilizationMessage)(Me, AddressOf OnRequestSkipStabilization)
            End If
        End If
        _disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
    End Sub
End Class
End Namespace
