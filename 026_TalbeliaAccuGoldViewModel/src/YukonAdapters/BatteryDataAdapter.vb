Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace YukonAdapters
    ''' <summary>
    ''' Forwards battery updates from the reporter as YukonBatteryDataChangedMessage on the default
    ''' messenger. The reporter is not owned here; Dispose only detaches the handler.
    ''' </summary>
    Public Class BatteryDataAdapter
        Implements IDisposable

        Private ReadOnly _batteryDataReporter As IReportBatteryData
        Private _disposedValue As Boolean

#Region "Public Interface"
        Public Sub New(batteryDataReporter As IReportBatteryData)
            _batteryDataReporter = batteryDataReporter
            ' Attaching here makes the reporter's event hold a reference to this adapter until
            ' Dispose detaches it; a Nothing reporter fails at this line.
            AddHandler _batteryDataReporter.BatteryDataChanged, AddressOf OnBatteryDataChanged
        End Sub
#End Region

#Region "Event Handlers"
        Private Sub OnBatteryDataChanged(sender As Object, e As YukonDataEventArgs)
            ' Results are converted before sending, so recipients of
            ' YukonBatteryDataChangedMessage get YukonBatteryData rather than the raw event
            ' results.
            Dim batteryData As YukonBatteryData = YukonBatteryDataConverter.Convert(e.Results)
            Messenger.Default.Send(New YukonBatteryDataChangedMessage(batteryData))
        End Sub
#End Region

#Region "IDispose"
        ''' <summary>
        ''' When disposing is False, the handler stays attached and only the flag is set, so the
        ''' reporter is never touched on that path.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not _disposedValue Then
                If disposing Then
                    RemoveHandler _batteryDataReporter.BatteryDataChanged, AddressOf OnBatteryDataChanged
                End If
            End If

            ' The flag is set on every call, so a second Dispose skips RemoveHandler.
            _disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub

#End Region

    End Class
End Namespace
