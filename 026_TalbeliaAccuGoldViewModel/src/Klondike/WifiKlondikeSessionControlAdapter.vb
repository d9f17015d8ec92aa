' Maps WiFi connection request messages onto the session start and stop operations inherited from
' SessionControlAdapterBase. The constructor registers three messenger handlers. An open request
' records feature usage and starts a session, while a close request or an application close both
' stop it. DisposeInternal unregisters the same three handlers, so the two lists must stay in
' step.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Tracking
Imports Obdedex.LogWrapper
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation

Namespace Klondike
Public Class WifiKlondikeSessionControlAdapter
  Inherits SessionControlAdapterBase
#Region "Private consts"
  Private Shared ReadOnly Log As Logger = New Logger(GetType(WifiKlondikeSessionControlAdapter).FullName)
#End Region

#Region "Constructor"

  Public Sub New(ByVal sessionController As IControlAKlondikeSession, ByVal messenger As IMessenger)
    MyBase.New(sessionController, messenger)
    ' Me is the recipient, and the same recipient and delegates are passed to Unregister in
    ' DisposeInternal.
    MessengerInstance.Register(Of RequestOpenDeviceConnectionMessage)(Me, New Action(Of RequestOpenDeviceConnectionMessage)(AddressOf OnRequestOpenDeviceConnectionMessage))
    MessengerInstance.Register(Of RequestCloseDeviceConnectionMessage)(Me, New Action(Of RequestCloseDeviceConnectionMessage)(AddressOf OnRequestCloseDeviceConnectionMessage))
    MessengerInstance.Register(Of CloseApplicationMessage)(Me, New Action(Of CloseApplicationMessage)(AddressOf OnCloseApplicationMessage))
  End Sub

#End Region

#Region "Event Handlers"
  Private Sub OnRequestOpenDeviceConnectionMessage(ByVal msg As RequestOpenDeviceConnectionMessage)
    Log.Log(LogLevel.Debug, GetHashCode() & "::Enter")
    ' Usage is recorded before StartSession, so the request is counted whatever the session start
    ' does.
    TrackRegulator.CurrentTracker.FeatureTracker().SetFeatureUsed("ConnectionRequest", "WiFi")
    StartSession()
  End Sub

  Private Sub OnRequestCloseDeviceConnectionMessage(ByVal msg As RequestCloseDeviceConnectionMessage)
    Log.Log(LogLevel.Debug, "Enter")
    StopSession()
  End Sub

  Private Sub OnCloseApplicationMessage(ByVal msg As CloseApplicationMessage)
    Log.Log(LogLevel.Debug, "Enter")
    ' Closing the application stops the session exactly as an explicit close request does.
    StopSession()
  End Sub
#End Region

#Region "protected Methods"
  Protected Overrides Sub DisposeInternal()
    ' The message types and handlers must match the constructor registrations one for one.
    MessengerInstance.Unregister(Of RequestOpenDeviceConnectionMessage)(Me, AddressOf OnRequestOpenDeviceConnectionMessage)
    MessengerInstance.Unregister(Of RequestCloseDeviceConnectionMessage)(Me, AddressOf OnRequestCloseDeviceConnectionMessage)
    MessengerInstance.Unregister(Of CloseApplicationMessage)(Me, AddressOf OnCloseApplicationMessage)
  End Sub
#End Region
End Class
End Namespace
