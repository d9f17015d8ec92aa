' Reports whether a device state counts as online by checking it against a fixed set of ten
' states. The set is built on first use and reused for every later call.
Imports System.Collections.Generic

Namespace Klondike

  ''' <summary>
  ''' Purpose of this class is to detect if the device is online in a specific state
  ''' </summary>
  Public NotInheritable Class KlondikeStateChecker
    Private Sub New()
    End Sub

    Private Shared _onlineStates As List(Of KlondikeState)

    Private Shared Sub Init()
      _onlineStates = New List(Of KlondikeState)()
      _onlineStates.Add(KlondikeState.Connected)
      _onlineStates.Add(KlondikeState.ApplyingSettings)
      _onlineStates.Add(KlondikeState.Measuring)
      _onlineStates.Add(KlondikeState.ReadingCalibration)
      _onlineStates.Add(KlondikeState.Ready)
      _onlineStates.Add(KlondikeState.RetrievingResults)
      _onlineStates.Add(KlondikeState.ZeroInitializing)
      _onlineStates.Add(KlondikeState.ZeroStabilizing)
      _onlineStates.Add(KlondikeState.DownloadingWave)
      _onlineStates.Add(KlondikeState.SleepPending)
    End Sub

    Public Shared Function IsOnlineState(ByVal state As KlondikeState) As Boolean
      ' The set is filled on the first call only. Any state not added in Init, such as Offline,
      ' yields False.
      If _onlineStates Is Nothing Then
        Init()
      End If
      Return _onlineStates.Contains(state)
    End Function
  End Class
End Namespace
