Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Tracking
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.Klondike.KlondikeClient.Contracts

Namespace Klondike
''' <summary>
''' Listens for requests to open and close the connection to an IP nugget. Messages originating from the Device Connection UI.
''' Upon receiving a message to open and close the device connection message it commands the session controller to open and close the device connection.

''' Requirement References:
'''   Requirement 2.8: System Control
'''   Obvalia HL-19-154
''' </summary>
Public Class IpKlondikeSessionControlAdapter
    Inherits SessionControlAdapterBase

    Private Shared ReadOnly Log As New Logger(GetType(IpKlondikeSessionControlAdapter).FullName)

    ''' <summary>
    ''' The three registrations are made on the injected messenger and must match the
    ''' unregistrations in DisposeInternal.
    ''' </summary>
    Public Sub New(ByVal sessionController As IControlAKlondikeSession, ByVal messenger As IMessenger)
        MyBase.New(sessionController, messenger)

        MessengerInstance.Register(Of RequestOpenDeviceConnectionMessage)(Me, AddressOf OnRequestOpenDeviceConnectionMessage)
        MessengerInstance.Register(Of RequestCloseDeviceConnectionMessage)(Me, AddressOf OnRequestCloseDeviceConnectionMessage)
        MessengerInstance.Register(Of CloseApplicationMessage)(Me, AddressOf OnCloseApplicationMessage)
    End Sub

    Private Sub OnRequestOpenDeviceConnectionMessage(ByVal msg As RequestOpenDeviceConnectionMessage)
        ' The hash code tells apart log entries from different adapter instances.
        Log.Log(LogLevel.Trace, CStr(GetHashCode()) & "::Enter")

        ' Usage is recorded before the trial check, so it is counted even when an expired trial
        ' blocks the connection.
        TrackRegulator.CurrentTracker.FeatureTracker.SetFeatureUsed("ConnectionRequest", "IP")

        StartSession()
    End Sub

    Private Sub OnRequestCloseDeviceConnectionMessage(ByVal msg As RequestCloseDeviceConnectionMessage)
        Log.Log(LogLevel.Trace, "Enter")
        StopSession()
    End Sub

    ''' <summary>
    ''' Closing the application stops the session the same way a user request does.
    ''' </summary>
    Private Sub OnCloseApplicationMessage(ByVal msg As CloseApplicationMessage)
        Log.Log(LogLevel.Trace, "Enter")
        StopSession()
    End Sub

    Protected Overrides Sub DisposeInternal()
        ' Each Unregister must name the same message type and handler as its Register call, or the
        ' earlier registration stays active.
        MessengerInstance.Unregister(Of RequestOpenDeviceConnectionMessage)(Me, AddressOf OnRequestOpenDeviceConnectionMessage)
        MessengerInstance.Unregister(Of RequestCloseDeviceConnectionMessage)(Me, AddressOf OnRequestCloseDeviceConnectionMessage)
        MessengerInstance.Unregister(Of CloseApplicationMessage)(Me, AddressOf OnCloseApplicationMessage)
    End Sub
End Class
End Namespace
