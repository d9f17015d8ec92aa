' Shares session start and stop logic and the dispose plumbing among session control adapters.
' Starting takes two steps. StartSession asks for the current trial mode by sending a message that
' carries Connect as its callback. Connect then either starts the session controller or, when the
' trial has run out, shows a toast instead. Derived classes supply DisposeInternal to undo their
' own registrations.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.Astatine.CryptoStore
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Obdedex.LogWrapper

Namespace YukonAdapters
    Public MustInherit Class SessionControlAdapterBase
        Implements IDisposable

        Private Shared ReadOnly _log As New Logger(GetType(SessionControlAdapterBase).FullName)
        Private ReadOnly _sessionController As IControlAYukonSession
        Private ReadOnly _messenger As IMessenger
        Private _isDisposed As Boolean

#Region "Public Interface"

        Public Sub New(sessionController As IControlAYukonSession, messenger As IMessenger)
            _sessionController = sessionController
            _messenger = messenger
        End Sub

#End Region

#Region "Internal Implementations"

        ''' <summary>
        ''' Exposes the injected messenger so derived classes register and unregister on the same
        ''' instance this base sends on.
        ''' </summary>
        Protected ReadOnly Property MessengerInstance As IMessenger
            Get
                Return _messenger
            End Get
        End Property

        Protected Sub StartSession()
            ' Nothing starts here. The session starts only when the recipient of this message
            ' invokes Connect with a TrialMode.
            MessengerInstance.Send(New GetTrialModeMessage(AddressOf Connect))
        End Sub

        Private Sub Connect(trialMode As TrialMode)
            ' Only an active trial with zero measurements left is blocked. An active trial with 3
            ' remaining, or any inactive trial, falls through to Start.
            If trialMode.IsTrialModeActive AndAlso trialMode.MeasurementsRemainingCount = 0 Then
                _log.Warn("Trial Mode Expired")
                Dim toast = New ToastTrialModeExpired(MessengerInstance)
                MessengerInstance.Send(New ShowToastMessage(toast))
                Return
            End If
            _sessionController.Start()
        End Sub

        Protected Sub StopSession()
            _sessionController.Stop()
        End Sub

#End Region

#Region "IDispose"

        Protected MustOverride Sub DisposeInternal()

        ''' <summary>
        ''' DisposeInternal runs at most once, and only for an explicit Dispose. The flag is set
        ''' even when disposing is False.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not _isDisposed Then
                If disposing Then
                    DisposeInternal()
                End If
            End If
            _isDisposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class
End Namespace
