' Handles the companion window mode by answering three messenger requests: enter the mode at app
' start, toggle it, and query whether it is on. Both change paths follow the same order. First
' they announce that a change is coming. Then they request a window arrangement inside an error
' guard. Finally they announce the resulting mode, read from settings. A failed arrangement is
' logged and shown as a toast that needs user confirmation, and the changed message is still sent
' afterwards.
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports GalaSoft.MvvmLight.Messaging

Namespace Helpers
Public Class ExcelCompanionAdapter
  Private _settings As SettingsWrapper

  Private Shared ReadOnly Log As New Logger

  Public Sub New(ByVal settings As SettingsWrapper)
    _settings = settings
    Messenger.Default.Register(Of EnterWindowCompanionModeOnAppStartMessage)(Me, AddressOf OnEnterWindowCompanionMode)
    Messenger.Default.Register(Of ToggleWindowCompanionModeMessage)(Me, AddressOf OnToggleWindowCompanionMode)
    Messenger.Default.Register(Of GetWindowCompanionModeMessage)(Me, AddressOf OnGetWindowCompanionMode)
  End Sub

  Private Sub OnEnterWindowCompanionMode(ByVal msg As EnterWindowCompanionModeOnAppStartMessage)
    Messenger.Default.Send(New WindowCompanionModeAboutToChangeMessage)
    TryToExecute(Sub()
                   Messenger.Default.Send(New RequestCompanionWindowArrangementOnAppStartMessage)
                 End Sub)
    ' The start-up path never changes the setting; it reports the stored value.
    Messenger.Default.Send(New WindowCompanionModeChangedMessage(_settings.IsInCompanionMode))
  End Sub

  Private Sub OnToggleWindowCompanionMode(ByVal msg As ToggleWindowCompanionModeMessage)
    Messenger.Default.Send(New WindowCompanionModeAboutToChangeMessage)
    TryToExecute(AddressOf ToggleCompanionMode)
    Messenger.Default.Send(New WindowCompanionModeChangedMessage(_settings.IsInCompanionMode))
  End Sub

  Private Sub ToggleCompanionMode()
    Log.Info("Enter")
    If _settings.IsInCompanionMode Then
      Messenger.Default.Send(New RequestNormalWindowArrangementMessage)
    Else
      Messenger.Default.Send(New RequestCompanionWindowArrangementMessage)
    End If
    ' The flag flips only after the arrangement request returns without throwing, so a failed
    ' arrangement leaves the stored mode unchanged.
    _settings.IsInCompanionMode = Not _settings.IsInCompanionMode
  End Sub

  Private Sub OnGetWindowCompanionMode(ByVal msg As GetWindowCompanionModeMessage)
    msg.Execute(_settings.IsInCompanionMode)
  End Sub

  Private Shared Sub TryToExecute(ByVal action As System.Action)
    Try
      action.Invoke()
    Catch ex As Exception
      Log.Error("Error while trying to toggle companion mode", ex)
      Dim errorMsg = New Toast.ToastFail(My.Resources.ViewModelResources.Toast_CompanionModeError, Toast.ToastClosingMode.WithUserConfirmation)
      Messenger.Default.Send(Of Messages.ShowToastMessage)(New Messages.ShowToastMessage(errorMsg))
    End Try
  End Sub
End Class
End Namespace
