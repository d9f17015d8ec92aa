' Builds trial mode adapters that share one storage chain created with the factory. The chain is a
' machine-scoped isolated store, a StringCypher built on a WindowsDriveSerialPasswordStore, and a
' TrialModeStorage combining both with a serializer. Create returns a full adapter wired to that
' storage, the current tracker, the messenger and the settings. CreateDummy needs only the
' messenger. After Dispose, both methods throw ObjectDisposedException.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Tracking
Imports Talbelia.Astatine.CryptoStore

Namespace Helpers
  Public Class TrialModeAdapterFactory
    Implements IDisposable

    Private ReadOnly _messenger As IMessenger

    Private _isolatedStorage As IAmAFileStorage = New IsolatedStorage(System.IO.IsolatedStorage.IsolatedStorageScope.Machine)
    Private _stringCypher As ICypherAString = New StringCypher(New WindowsDriveSerialPasswordStore())
    Private _trialModeStorage As IPersistTheTrialMode = New TrialModeStorage(_isolatedStorage, New TrialModeSerializer, _stringCypher)
    Private _settings As SettingsWrapper

    Public Sub New(ByVal messenger As IMessenger, ByVal settings As SettingsWrapper)
      _messenger = messenger
      _settings = settings
    End Sub

    Public Function Create() As IAdaptTheTrialMode
      If disposedValue Then
        Throw New ObjectDisposedException("TrialModeAdapterFactory")
      End If

      ' TrackRegulator.CurrentTracker is read on each call, so adapters created later pick up
      ' whatever tracker is current then.
      Return New TrialModeAdapter(_trialModeStorage, TrackRegulator.CurrentTracker, _messenger, _settings)
    End Function

    Public Function CreateDummy() As IAdaptTheTrialMode
      If disposedValue Then
        Throw New ObjectDisposedException("TrialModeAdapterFactory")
      End If

      Return New DummyTrialModeAdapter(_messenger)
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean

    ''' <summary>
    ''' Only the isolated store is actually disposed; the storage and cipher references are just
    ''' cleared.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not disposedValue Then
        If disposing Then
          ' dispose managed state (managed objects).
          If _trialModeStorage IsNot Nothing Then
            _trialModeStorage = Nothing
          End If
          If _stringCypher IsNot Nothing Then
            _stringCypher = Nothing
          End If
          If _isolatedStorage IsNot Nothing Then
            _isolatedStorage.Dispose()
          End If
          _isolatedStorage = Nothing
        End If
      End If
      disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub
#End Region

  End Class
End Namespace
