' Forwards each RequestUpdateMeasurementProfileLibraryMessage from the messenger to the
' profile-library updater, with no arguments passed on.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace YukonAdapters
Public Class UpdateMeasurementProfileLibraryAdapter
    Implements IDisposable

    Private ReadOnly _measurementProfileLibraryUpdater As ICanUpdateMeasurementProfileLibrary
    Private ReadOnly _messenger As IMessenger


    Public Sub New(measurementProfileLibraryUpdater As ICanUpdateMeasurementProfileLibrary,
                   messenger As IMessenger)

        _measurementProfileLibraryUpdater = measurementProfileLibraryUpdater
        _messenger = messenger

        _messenger.Register(Of RequestUpdateMeasurementProfileLibraryMessage)(Me, AddressOf OnRequestUpdateMeasurementProfileLibrary)

    End Sub

    Private Sub OnRequestUpdateMeasurementProfileLibrary(msg As RequestUpdateMeasurementProfileLibraryMessage)
        _measurementProfileLibraryUpdater.UpdateMeasurementProfileLibrary()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Removes every registration this instance holds for that message type, so later requests
        ' are no longer forwarded.
        _messenger.Unregister(Of RequestUpdateMeasurementProfileLibraryMessage)(Me)
    End Sub
End Class
End Namespace
