Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Klondike.KlondikeClient.Contracts

Namespace Klondike
''' <summary>
''' Listens for PendingSleepTimeDataChanged messages from the passed in IReportPendingSleepTimeData object.
''' Whenever this device reports a change in Pending Sleep Time Values it is converted to 
''' a view model and sent on to any other listeners.
''' </summary>
Public Class PendingSleepTimeDataAdapter
    Implements IDisposable

    Private ReadOnly _pendingSleepTimeDataReporter As IReportPendingSleepTimeData

    Public Sub New(ByVal pendingSleepTimeDataReporter As IReportPendingSleepTimeData)
        _pendingSleepTimeDataReporter = pendingSleepTimeDataReporter
        AddHandler _pendingSleepTimeDataReporter.PendingSleepTimeDataChanged, AddressOf OnPendingSleepTimeDataChanged
    End Sub


    ''' <summary>
    ''' Runs on whichever thread raises the event. An empty report converts to Nothing, and the
    ''' message is still sent carrying Nothing.
    ''' </summary>
    Private Sub OnPendingSleepTimeDataChanged(ByVal sender As Object, ByVal e As KlondikeDataEventArgs)

        Dim pendingSleepTimeData As KlondikePendingSleepTimeData
        pendingSleepTimeData = KlondikePendingSleepTimeDataConverter.Convert(e.Results)

        ' Sent on the default messenger rather than an injected one, so listeners must register
        ' there.
        GalaSoft.MvvmLight.Messaging.Messenger.Default.Send(New KlondikePendingSleepTimeDataChangedMessage(pendingSleepTimeData))
    End Sub

#Region "IDisposable Support"

    Private disposedValue As Boolean

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The new AddressOf delegate matches the one added in the constructor because
                ' delegates compare by target and method.
                RemoveHandler _pendingSleepTimeDataReporter.PendingSleepTimeDataChanged, AddressOf OnPendingSleepTimeDataChanged
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

#End Region
End Class
End Namespace
