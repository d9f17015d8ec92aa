' Supplies a trial-mode state built once in the constructor, both through its properties and in
' reply to trial-mode request messages sent over the messenger.
Imports Talbelia.Astatine.CryptoStore

Namespace Helpers
Public Class DummyTrialModeAdapter
    Implements IAdaptTheTrialMode

    Private _trialMode As IAmATrialMode

    Private ReadOnly _messenger As GalaSoft.MvvmLight.Messaging.IMessenger

    Public ReadOnly Property MeasurementsRemainingCount As Integer Implements IAdaptTheTrialMode.MeasurementsRemainingCount
        Get
            Return _trialMode.MeasurementsRemainingCount
        End Get
    End Property

    Public ReadOnly Property IsTrialModeActive As Boolean Implements IAdaptTheTrialMode.IsTrialModeActive
        Get
            Return _trialMode.IsTrialModeActive
        End Get
    End Property

    Public Sub New(messenger As GalaSoft.MvvmLight.Messaging.IMessenger)
        If messenger Is Nothing Then Throw New ArgumentNullException(NameOf(messenger))
        _trialMode = New TrialMode(100, False)
        _messenger = messenger
        ' Registers this instance as recipient for trial-mode requests for as long as the
        ' messenger keeps the registration.
        _messenger.Register(Of Messages.GetTrialModeMessage)(Me, AddressOf OnGetTrialModeMessage)
    End Sub

    Private Sub OnGetTrialModeMessage(msg As Messages.GetTrialModeMessage)
        ' Replies with a new TrialMode built from the current values, so the receiver never holds
        ' the adapter's own instance.
        msg.Execute(New TrialMode(_trialMode.MeasurementsRemainingCount, _trialMode.IsTrialModeActive, _trialMode.IsTemporary))
    End Sub


    ''' <summary>
    ''' Does nothing, so the properties keep reporting the values set in the constructor.
    ''' </summary>
    Public Sub Unlock() Implements IAdaptTheTrialMode.Unlock

    End Sub
End Class
End Namespace
