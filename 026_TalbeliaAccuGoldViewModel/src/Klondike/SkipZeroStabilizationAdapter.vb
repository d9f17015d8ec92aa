' Forwards each RequestSkipStabilizationMessage from the default messenger to the injected
' skipper's SkipZeroStabilizing. The constructor makes the messenger registration, and the class
' holds no other state.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Klondike.KlondikeClient
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace Klondike

  Public Class SkipZeroStabilizationAdapter
    Private ReadOnly _zeroStabilizationSkipper As Contracts.ICanSkipZeroStabilizing

    Public Sub New(ByVal zeroStabilizationSkipper As Contracts.ICanSkipZeroStabilizing)
      _zeroStabilizationSkipper = zeroStabilizationSkipper
      Messenger.Default.Register(Of RequestSkipStabilizationMessage)(Me, AddressOf OnRequestSkipStabilization)
    End Sub

    Private Sub OnRequestSkipStabilization(msg As RequestSkipStabilizationMessage)
      Me._zeroStabilizationSkipper.SkipZeroStabilizing()
    End Sub

  End Class
End Namespace
