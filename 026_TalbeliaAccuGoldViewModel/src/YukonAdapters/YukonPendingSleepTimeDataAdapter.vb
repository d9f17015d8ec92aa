' Turns the reporter's pending sleep time change events into messages on the default MVVM Light
' messenger. Each event's raw results are converted into a YukonPendingSleepTimeData object and
' broadcast. The subscription made in the constructor stays active until Dispose removes it.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace YukonAdapters
    Public Class YukonPendingSleepTimeDataAdapter
        Implements IDisposable

        Private ReadOnly _pendingSleepTimeDataReporter As IReportPendingSleepTimeData
        Private disposedValue As Boolean

#Region "Public Interface"

        Public Sub New(pendingSleepTimeDataReporter As IReportPendingSleepTimeData)
            _pendingSleepTimeDataReporter = pendingSleepTimeDataReporter
            ' The reporter holds a reference to this adapter until Dispose removes the handler.
            AddHandler _pendingSleepTimeDataReporter.PendingSleepTimeDataChanged, AddressOf OnPendingSleepTimeDataChanged
        End Sub

#End Region

#Region "Event Implementations"

        Private Sub OnPendingSleepTimeDataChanged(sender As Object, e As YukonDataEventArgs)
            ' Conversion runs on whichever thread raises the event, and the message is sent on
            ' that same thread.
            Dim pendingSleepTimeData As YukonPendingSleepTimeData = YukonPendingSleepTimeDataConverter.Convert(e.Results)
            Messenger.Default.Send(New YukonPendingSleepTimeDataChangedMessage(pendingSleepTimeData))
        End Sub

#End Region

#Region "IDispose"

        ''' <summary>
        ''' Removes the handler only on the first call with disposing True. Later calls do nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not disposedValue Then
                If disposing Then
                    RemoveHandler _pendingSleepTimeDataReporter.PendingSleepTimeDataChanged, AddressOf OnPendingSleepTimeDataChanged
                End If
            End If

            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub

#End Region

    End Class
End Namespace
