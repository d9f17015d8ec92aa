' Forwards battery updates from an IReportBatteryData source to the MVVM Light default messenger.
' Each BatteryDataChanged event is converted by KlondikeBatteryDataConverter and broadcast as a
' KlondikeBatteryDataChangedMessage. The event subscription is made in the constructor and removed
' again by Dispose.
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace Klondike

    Public Class BatteryDataAdapter
        Implements IDisposable

        Private ReadOnly _batteryDataReporter As IReportBatteryData

        Public Sub New(batteryDataReporter As IReportBatteryData)
            Me._batteryDataReporter = batteryDataReporter

            AddHandler _batteryDataReporter.BatteryDataChanged, AddressOf OnBatteryDataChanged
        End Sub

        Private Sub OnBatteryDataChanged(sender As Object, e As KlondikeDataEventArgs)
            Dim batteryDataChangedArgs = KlondikeBatteryDataConverter.Convert(e.Results)
            Messenger.Default.Send(New KlondikeBatteryDataChangedMessage(batteryDataChangedArgs))
        End Sub

        Private _disposedValue As Boolean

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me._disposedValue Then
                If disposing Then
                    ' Detaching lets the reporter stop holding a reference to this adapter, and
                    ' the _disposedValue check keeps a second Dispose call from detaching again.
                    RemoveHandler _batteryDataReporter.BatteryDataChanged, AddressOf OnBatteryDataChanged
                End If
            End If

            Me._disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
        End Sub
    End Class
End Namespace
