' Connects three messenger messages to the base class's session control: an open-connection
' request starts a session, and a close-connection request or application close stops it. The
' constructor registers the handlers, and DisposeInternal removes the same three registrations.
Imports System.ComponentModel
Imports Talbelia.Yukon.YukonClient
Imports Talbelia.Yukon.YukonClient.Contracts
Imports System.Net.Sockets
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.MeasuringSettings
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation

Namespace YukonAdapters
    Public Class WifiYukonSessionControlAdapter
        Inherits SessionControlAdapterBase

        Private Shared ReadOnly _log As Logger = New Logger(GetType(WifiYukonSessionControlAdapter).FullName)

        ' Constructor.
        Sub New(sessionController As IControlAYukonSession, messenger As IMessenger)
            ' The registrations below use MessengerInstance from the base class, so the base
            ' constructor must run first.
            MyBase.New(sessionController, messenger)

            MessengerInstance.Register(Of RequestOpenDeviceConnectionMessage)(Me, AddressOf OnRequestOpenDeviceConnectionMessage)
            MessengerInstance.Register(Of RequestCloseDeviceConnectionMessage)(Me, AddressOf OnRequestCloseDeviceConnectionMessage)
            MessengerInstance.Register(Of CloseApplicationMessage)(Me, AddressOf OnCloseApplicationMessage)
        End Sub

        Private Sub OnRequestOpenDeviceConnectionMessage(msg As RequestOpenDeviceConnectionMessage)
            ' The hash code tells apart log lines from several adapter instances.
            _log.Info($"{GetHashCode()}::Enter")
            StartSession()
        End Sub

        Private Sub OnRequestCloseDeviceConnectionMessage(msg As RequestCloseDeviceConnectionMessage)
            _log.Info($"{GetHashCode()}::Enter")
            StopSession()
        End Sub

        ''' <summary>
        ''' Closing the application stops the session the same way an explicit close request does.
        ''' </summary>
        Private Sub OnCloseApplicationMessage(msg As CloseApplicationMessage)
            _log.Info($"{GetHashCode()}::Enter")
            StopSession()
        End Sub

        Protected Overrides Sub DisposeInternal()
            ' Passing the same handler delegates removes only these registrations for this
            ' instance.
            MessengerInstance.Unregister(Of RequestOpenDeviceConnectionMessage)(Me, AddressOf OnRequestOpenDeviceConnectionMessage)
            MessengerInstance.Unregister(Of RequestCloseDeviceConnectionMessage)(Me, AddressOf OnRequestCloseDeviceConnectionMessage)
            MessengerInstance.Unregister(Of CloseApplicationMessage)(Me, AddressOf OnCloseApplicationMessage)
        End Sub

    End Class

End Namespace
