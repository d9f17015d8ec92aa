Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.Astatine.CryptoStore
Imports Talbelia.Klondike.KlondikeClient.Contracts

Namespace Klondike
''' <summary>
''' Listens for requests to open and close the connection to an Klondike session. 
''' Upon receiving a message to open the device connection 
''' it commands the session controler to open the connection.

''' Upon receiving a message to close the device connection 
''' it commands the session controler to close the connection.

''' Requirement References:
'''   Requirement 2.8: System Control
'''   Obvalia HL-19-154
''' </summary>
Public MustInherit Class SessionControlAdapterBase
    Implements IDisposable

    Private ReadOnly _sessionController As IControlAKlondikeSession
    Private ReadOnly _messenger As IMessenger

    Private _isDisposed As Boolean

    Protected MustOverride Sub DisposeInternal()

    Protected ReadOnly Property MessengerInstance As IMessenger
        Get
            Return _messenger
        End Get
    End Property

    Public Sub New(ByVal sessionController As IControlAKlondikeSession, ByVal messenger As IMessenger)
        _sessionController = sessionController
        _messenger = messenger
    End Sub

    Protected Sub StartSession()
        ' The session starts only if a recipient of GetTrialModeMessage calls back into Connect.
        ' With no recipient, nothing happens.
        MessengerInstance.Send(Of GetTrialModeMessage)(New GetTrialModeMessage(AddressOf Connect))
    End Sub

    Private Sub Connect(ByVal trialMode As TrialMode)
        ' Only an active trial with zero measurements left is blocked. With 3 left, or with the
        ' trial inactive, Start runs.
        If trialMode.IsTrialModeActive AndAlso trialMode.MeasurementsRemainingCount = 0 Then
            Dim expiredToast As ToastTrialModeExpired = New ToastTrialModeExpired(MessengerInstance)
            MessengerInstance.Send(New ShowToastMessage(expiredToast))
        Else
            _sessionController.Start()
        End If
    End Sub

    Protected Sub StopSession()
        ' Stopping never depends on trial state.
        _sessionController.Stop()
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me._isDisposed Then
            If disposing Then
                ' DisposeInternal runs at most once and only on an explicit Dispose. Subclasses
                ' release their registrations there.
                DisposeInternal()
            End If
        End If
        Me._isDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
End Namespace
