' Starts and stops a device session in response to navigation and application messages received
' through an injected messenger. An open request starts a session through the base class, which
' first checks trial mode. A close request and application shutdown both stop the session. The
' three registrations made in the constructor are removed in DisposeInternal, which the base
' Dispose calls once.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Obdedex.LogWrapper

Namespace YukonAdapters
    Public Class IpYukonSessionControlAdapter
        Inherits SessionControlAdapterBase

        Private Shared ReadOnly _log As New Logger(GetType(IpYukonSessionControlAdapter).FullName)

#Region "Public Interface"
        ''' <summary>
        ''' Registers on MessengerInstance, the messenger passed in here, rather than on the default
        ''' messenger.
        ''' </summary>
        Public Sub New(sessionController As IControlAYukonSession, messenger As IMessenger)
            MyBase.New(sessionController, messenger)

            MessengerInstance.Register(Of RequestOpenDeviceConnectionMessage)(Me, AddressOf OnRequestOpenDeviceConnectionMessage)
            MessengerInstance.Register(Of RequestCloseDeviceConnectionMessage)(Me, AddressOf OnRequestCloseDeviceConnectionMessage)
            MessengerInstance.Register(Of CloseApplicationMessage)(Me, AddressOf OnCloseApplicationMessage)
        End Sub

#End Region

#Region "Internal Event Implementations"

        Private Sub OnRequestOpenDeviceConnectionMessage(msg As RequestOpenDeviceConnectionMessage)
            ' The hash code prefix tells apart log lines from separate adapter instances.
            _log.Info(GetHashCode() & "::Enter")
            StartSession()
        End Sub

        Private Sub OnRequestCloseDeviceConnectionMessage(msg As RequestCloseDeviceConnectionMessage)
            _log.Info(GetHashCode() & "::Enter")
            StopSession()
        End Sub

        Private Sub OnCloseApplicationMessage(msg As CloseApplicationMessage)
            _log.Info(GetHashCode() & "::Enter")
            ' Closing the application stops the session the same way an explicit close request
            ' does.
            StopSession()
        End Sub

#End Region


#Region "IDispose"

        Protected Overrides Sub DisposeInternal()
            MessengerInstance.Unregister(Of RequestOpenDeviceConnectionMessage)(Me, AddressOf OnRequestOpenDeviceConnectionMessage)
            MessengerInstance.Unregister(Of RequestCloseDeviceConnectionMessage)(Me, AddressOf OnRequestCloseDeviceConnectionMessage)
            MessengerInstance.Unregister(Of CloseApplicationMessage)(Me, AddressOf OnCloseApplicationMessage)
        End Sub

#End Region

    End Class

End Namespace
